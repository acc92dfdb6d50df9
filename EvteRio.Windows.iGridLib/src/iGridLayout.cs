/*
 * Saves and restores column widths, display order and visibility as text, and holds the grid's
 * line colors. The layout writes each column's values in index order and reads them back by key,
 * touching only what Flags selects, both when writing and when reading. On reading, widths and
 * visibility apply at once, but orders are gathered and placed after all lines are read, inside
 * one update bracket.
 */
namespace EvteRio.Windows.iGridLib
{
   using System;
   using System.Collections.Generic;
   using System.Drawing;
   using System.Text;

   /// <summary>What a column layout keeps.</summary>
   [Flags]
   public enum iGLayoutFlags { ColWidths = 16, ColOrder = 32, ColVisibility = 64 }

   /// <summary>
   /// The columns' layout as plain text, one line a column in index order:
   /// key;Width=80;Order=0;Visible=True, with only the parts that Flags names.
   /// </summary>
   public class iGLayout
   {
      private readonly iGrid grid;

      internal iGLayout(iGrid grid) { this.grid = grid; }

      public iGLayoutFlags Flags { get; set; }

      public string Text
      {
         get
         {
            var text = new StringBuilder();
            foreach (var col in grid.Cols.items)
            {
               text.Append(col.Key);
               // With ColWidths | ColVisibility, a column a of width 50 gives the line
               // a;Width=50;Visible=True.
               if ((Flags & iGLayoutFlags.ColWidths) != 0) text.Append(";Width=").Append(col.Width);
               if ((Flags & iGLayoutFlags.ColOrder) != 0) text.Append(";Order=").Append(col.Order);
               if ((Flags & iGLayoutFlags.ColVisibility) != 0) text.Append(";Visible=").Append(col.Visible);
               text.AppendLine();
            }
            return text.ToString();
         }
         set
         {
            var orders = new List<KeyValuePair<int, iGCol>>();
            // Every setter below repaints; this bracket, closed by EndUpdate at the end, batches
            // those repaints.
            grid.BeginUpdate();
            // Lines split on both CR and LF, and empty entries drop, so CRLF, LF and trailing
            // newlines all parse.
            foreach (var line in value.Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
            {
               var parts = line.Split(';');
               var col = grid.Cols[parts[0]];
               // Lines whose key matches no column are skipped; with duplicate keys, the first
               // matching column gets every such line.
               if (col == null) continue;
               for (int i = 1; i < parts.Length; i++)
               {
                  var pair = parts[i].Split('=');
                  // A part whose flag is off is ignored even when present; widths go through the
                  // Width setter and so keep the MinWidth floor.
                  if (pair[0] == "Width" && (Flags & iGLayoutFlags.ColWidths) != 0) col.Width = int.Parse(pair[1]);
                  if (pair[0] == "Order" && (Flags & iGLayoutFlags.ColOrder) != 0) orders.Add(new KeyValuePair<int, iGCol>(int.Parse(pair[1]), col));
                  if (pair[0] == "Visible" && (Flags & iGLayoutFlags.ColVisibility) != 0) col.Visible = bool.Parse(pair[1]);
               }
            }
            // Placed from the first position on, each column lands where the text puts it.
            orders.Sort((a, b) => a.Key.CompareTo(b.Key));
            // For columns a,b,c with c;Order=0, a;Order=1 and b;Order=2, the first step gives
            // c,a,b and the next two leave it so. List.Sort is not stable, so equal orders land in
            // no set sequence.
            foreach (var pair in orders) pair.Value.Order = pair.Key;
            grid.EndUpdate();
         }
      }
   }

   public class iGGridLines
   {
      internal iGGridLines(iGrid grid)
      {
         Horizontal = new iGPenStyle(grid);
         Vertical = new iGPenStyle(grid);
         HorizontalLastRow = new iGPenStyle(grid);
         VerticalLastCol = new iGPenStyle(grid);
      }

      /// <summary>Between rows.</summary>
      public iGPenStyle Horizontal { get; }
      /// <summary>Between columns.</summary>
      public iGPenStyle Vertical { get; }
      /// <summary>Under the last row.</summary>
      public iGPenStyle HorizontalLastRow { get; }
      /// <summary>After the last column.</summary>
      public iGPenStyle VerticalLastCol { get; }
   }

   public class iGPenStyle
   {
      private readonly iGrid grid;
      /// <summary>
      /// Each pen starts as the system's light control color and repaints the grid when the color
      /// changes.
      /// </summary>
      private Color color = SystemColors.ControlLight;

      internal iGPenStyle(iGrid grid) { this.grid = grid; }

      public Color Color { get { return color; } set { color = value; grid.Repaint(); } }
   }
}
