/*
 * Keeps a grid's columns and rows as lists that the grid, its cells and its layout reach into
 * directly. Each row holds one cell per column in column index order. Every path here that adds or
 * drops a column also adds or drops the matching cell in every row, and a new row builds cells for
 * all current columns. Columns also keep a second list for display order, apart from index order.
 * Most setters store the value and then ask the grid to repaint.
 */
namespace EvteRio.Windows.iGridLib
{
   using System;
   using System.Collections.Generic;

   public enum iGRowType { Normal = 0, Group = 1 }

   public enum iGTreeButtonState { Absent = 0, Hidden = 1, Visible = 3 }

   /// <summary>The settings of a column that Cols.Add creates.</summary>
   public class iGColPattern
   {
      /// <summary>
      /// Found by the string indexer of the column collection; null by default, as in the columns
      /// that Count adds.
      /// </summary>
      public string Key { get; set; }
      public string Text { get; set; }
      public int Width { get; set; } = 60;
      public int MinWidth { get; set; } = -1;
      public bool Visible { get; set; } = true;
   }

   public class iGCol
   {
      private readonly iGrid grid;
      private readonly int minWidth;
      private string text;
      private int width;
      private bool visible;

      internal iGCol(iGrid grid, iGColPattern pattern)
      {
         this.grid = grid;
         Key = pattern.Key;
         text = pattern.Text;
         minWidth = pattern.MinWidth;
         // Width is the largest of the pattern's Width, MinWidth and zero: Width 60 with MinWidth
         // 80 gives 80, and Width -5 with the default MinWidth -1 gives 0.
         width = Math.Max(Math.Max(pattern.Width, minWidth), 0);
         visible = pattern.Visible;
      }

      public string Key { get; set; }
      public string Text { get { return text; } set { text = value; grid.Repaint(); } }

      /// <summary>Never below the MinWidth of the column's pattern.</summary>
      public int Width { get { return width; } set { width = Math.Max(Math.Max(value, minWidth), 0); grid.Repaint(); } }
      public bool Visible { get { return visible; } set { visible = value; grid.Repaint(); } }
      /// <summary>
      /// Position in the index list, found by a linear search; each row's cell list uses the same
      /// position.
      /// </summary>
      public int Index => grid.Cols.items.IndexOf(this);

      /// <summary>The display position. Setting it moves the column there and shifts the others.</summary>
      public int Order
      {
         get { return grid.Cols.order.IndexOf(this); }
         // The position is taken after the column is removed, so valid values run from 0 to
         // Count-1; with order a,b,c, setting c to 0 gives c,a,b.
         set { grid.Cols.order.Remove(this); grid.Cols.order.Insert(value, this); grid.Repaint(); }
      }

      /// <summary>The style of the column's cells that have no Style of their own.</summary>
      public iGCellStyle CellStyle { get; set; } = new iGCellStyle();

      /// <summary>The value that rows added later get in this column.</summary>
      public object DefaultCellValue { get; set; }
   }

   public class iGColCollection
   {
      private readonly iGrid grid;
      /// <summary>
      /// items is index order and lines up with every row's cells; order is display order; both
      /// lists hold the same columns.
      /// </summary>
      internal readonly List<iGCol> items = new List<iGCol>(), order = new List<iGCol>();

      internal iGColCollection(iGrid grid) { this.grid = grid; }

      public iGCol this[int index] => items[index];
      /// <summary>
      /// Returns the first column with that key, or null if no column has it.
      /// </summary>
      public iGCol this[string key] => items.Find(col => col.Key == key);

      /// <summary>Growing adds plain columns; shrinking drops the last ones with their cells.</summary>
      public int Count
      {
         get { return items.Count; }
         set
         {
            while (items.Count < value) Add(new iGColPattern());
            while (items.Count > value)
            {
               // Display order drops the column too, so the two lists keep the same members.
               order.Remove(items[items.Count - 1]);
               items.RemoveAt(items.Count - 1);
               // After the RemoveAt, items.Count equals the dropped column's index, so this
               // removes that column's cell from every row.
               foreach (var row in grid.Rows.items) row.cells.RemoveAt(items.Count);
            }
            grid.Changed();
         }
      }

      public iGCol Add(iGColPattern pattern)
      {
         var col = new iGCol(grid, pattern);
         items.Add(col);
         order.Add(col);
         // Keeps every existing row's cell list one-for-one with items; the new column also lands
         // last in display order.
         foreach (var row in grid.Rows.items) row.cells.Add(new iGCell(row, col));
         grid.Repaint();
         return col;
      }
   }

   /// <summary>The settings of a row that Rows.Add and Rows.Insert create.</summary>
   public class iGRowPattern
   {
      public int Height { get; set; } = 18;
      public iGRowType Type { get; set; }
      public int Level { get; set; }
      public iGTreeButtonState TreeButton { get; set; }
   }

   public class iGRow
   {
      internal readonly iGrid grid;
      internal readonly List<iGCell> cells = new List<iGCell>();
      internal readonly iGRowType type;
      /// <summary>
      /// Type and tree button are fixed when the row is made; only Height, Level, Visible and
      /// Expanded change later.
      /// </summary>
      internal readonly iGTreeButtonState treeButton;
      private int height, level;
      private bool visible = true, expanded = true;

      internal iGRow(iGrid grid, iGRowPattern pattern)
      {
         this.grid = grid;
         // The pattern's values are copied, so changing the pattern afterward leaves this row as
         // it is.
         height = pattern.Height;
         level = pattern.Level;
         type = pattern.Type;
         treeButton = pattern.TreeButton;
         // Adds one cell per current column in index order, matching the column list.
         foreach (var col in grid.Cols.items) cells.Add(new iGCell(this, col));
      }

      public int Index => grid.Rows.items.IndexOf(this);
      public int Height { get { return height; } set { height = value; grid.Repaint(); } }
      public int Level { get { return level; } set { level = value; grid.Repaint(); } }
      public bool Visible { get { return visible; } set { visible = value; grid.Repaint(); } }

      /// <summary>A collapsed row hides the rows after it with a greater Level.</summary>
      public bool Expanded { get { return expanded; } set { expanded = value; grid.Repaint(); } }
   }

   public class iGRowCollection
   {
      private readonly iGrid grid;
      internal readonly List<iGRow> items = new List<iGRow>();

      internal iGRowCollection(iGrid grid) { this.grid = grid; }

      public iGRow this[int index] => items[index];

      /// <summary>Growing adds rows made after the grid's DefaultRow; shrinking drops the last ones.</summary>
      public int Count
      {
         get { return items.Count; }
         set
         {
            while (items.Count < value) Add(grid.DefaultRow);
            // Drops the rows from index value onward; a value of zero empties the list.
            if (items.Count > value) items.RemoveRange(value, items.Count - value);
            grid.Changed();
         }
      }

      public iGRow Add(iGRowPattern pattern) => Insert(items.Count, pattern);

      /// <summary>
      /// Index runs from 0 to Count; Add passes Count to append.
      /// </summary>
      public iGRow Insert(int index, iGRowPattern pattern)
      {
         var row = new iGRow(grid, pattern);
         items.Insert(index, row);
         grid.Repaint();
         return row;
      }

      public void CollapseAll() => SetExpanded(false);
      public void ExpandAll() => SetExpanded(true);

      private void SetExpanded(bool expanded)
      {
         // Each row's Expanded setter repaints. Bracketing the loop with BeginUpdate and EndUpdate
         // lets those calls end in a single repaint, as the batching test shows.
         grid.BeginUpdate();
         foreach (var row in items) row.Expanded = expanded;
         grid.EndUpdate();
      }
   }
}
