namespace EvteRio.Windows.iGridLib
{
   using System;
   using System.Collections.ObjectModel;
   using System.Drawing;

   public enum iGCellType { Text = 1, CheckBox = 2 }

   [Flags]
   public enum iGCellTypeFlags { Plain = 1, DropDownList = 4 }

   public enum iGContentAlignment { NotSet = 0, MiddleCenter = 32 }

   public class iGCell
   {
      internal readonly iGRow row;
      private readonly iGCol col;
      private object value;
      private Color backColor, foreColor;
      private Font font;
      private iGCellStyle style;

      internal iGCell(iGRow row, iGCol col)
      {
         this.row = row;
         this.col = col;
         value = col.DefaultCellValue;
      }

      public object Value { get { return value; } set { this.value = value; row.grid.Repaint(); } }

      /// <summary>
      /// What the cell shows: the value as text, for a drop-down list cell the Text of the item
      /// whose Value equals the cell's, and while CellDynamicContents has a handler, what it leaves.
      /// </summary>
      public string Text
      {
         get
         {
            var list = DropDownList;
            int index = list?.IndexOf(value) ?? -1;
            string text = index >= 0 ? list.Items[index].Text : Convert.ToString(value);
            return row.grid.GetDynamicText(this, text);
         }
      }

      public Color BackColor { get { return backColor; } set { backColor = value; row.grid.Repaint(); } }
      public Color ForeColor { get { return foreColor; } set { foreColor = value; row.grid.Repaint(); } }
      public Font Font { get { return font; } set { font = value; row.grid.Repaint(); } }

      /// <summary>Once set, it takes the place of the column's CellStyle as a whole.</summary>
      public iGCellStyle Style { get { return style; } set { style = value; row.grid.Repaint(); } }

      public iGCellType Type => (style ?? col.CellStyle).Type;
      public int RowIndex => row.Index;
      public int ColIndex => col.Index;

      internal iGDropDownList DropDownList
      {
         get
         {
            var effective = style ?? col.CellStyle;
            return (effective.TypeFlags & iGCellTypeFlags.DropDownList) != 0 ? effective.DropDownControl : null;
         }
      }

      internal iGContentAlignment ImageAlign => (style ?? col.CellStyle).ImageAlign;
   }

   public class iGCellCollection
   {
      private readonly iGrid grid;

      internal iGCellCollection(iGrid grid) { this.grid = grid; }

      public iGCell this[int rowIndex, int colIndex] => grid.Rows[rowIndex].cells[colIndex];
   }

   public class iGCellStyle
   {
      public iGCellStyle() { }

      /// <summary>The designer's form for a grid's default style; it starts with the same settings.</summary>
      public iGCellStyle(bool isDefault) { }

      public iGDropDownList DropDownControl { get; set; }
      public iGCellTypeFlags TypeFlags { get; set; } = iGCellTypeFlags.Plain;
      public iGCellType Type { get; set; } = iGCellType.Text;

      /// <summary>Where a check box is drawn in the cell; NotSet draws it at the leading edge.</summary>
      public iGContentAlignment ImageAlign { get; set; }
   }

   public class iGColHdrStyle
   {
      /// <summary>The designer's form for a grid's default column header style.</summary>
      public iGColHdrStyle(bool isDefault) { }
   }

   public class iGDropDownList
   {
      public iGDropDownListItemCollection Items { get; } = new iGDropDownListItemCollection();

      /// <summary>When set, the open list is as wide as its widest item, and never narrower than the cell.</summary>
      public bool AutoWidth { get; set; }
      public int MaxVisibleRowCount { get; set; } = 8;

      /// <summary>The index of the first item whose Value equals value, or -1.</summary>
      internal int IndexOf(object value)
      {
         for (int i = 0; i < Items.Count; i++)
         {
            if (Equals(Items[i].Value, value)) return i;
         }
         return -1;
      }

      public class iGDropDownListItemCollection : Collection<iGDropDownListItem>
      {
         public iGDropDownListItem Add(object value, string text)
         {
            var item = new iGDropDownListItem { Value = value, Text = text };
            Add(item);
            return item;
         }
      }
   }

   public class iGDropDownListItem
   {
      public object Value { get; set; }
      public string Text { get; set; }
   }
}
