/*
 * Tests grid behavior through the public API and through protected Control handlers called by
 * reflection. Each test builds the same small grid and then checks update batching, dynamic cell
 * text, or which tool tip requests are raised as the pointer moves.
 */
namespace EvteRio.Windows.iGridLib.Tests
{
   using System;
   using System.Drawing;
   using System.Reflection;
   using System.Windows.Forms;
   using Xunit;

   /// <summary>Grid rules that GridControl cannot reach.</summary>
   public class iGridTests
   {
      /// <summary>
      /// Invokes a non-public Control method, such as OnMouseMove, by name to feed input without a
      /// real window message.
      /// </summary>
      private static void Deliver(Control target, string method, EventArgs e) =>
         typeof(Control).GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(target, new object[] { e });

      /// <summary>A grid of two 50-pixel columns under a 20-pixel header, with two 20-pixel rows.</summary>
      private static iGrid NewGrid()
      {
         var grid = new iGrid { Size = new Size(200, 150) };
         // Set before Rows.Count so both new rows take the 20-pixel height.
         grid.DefaultRow.Height = 20;
         grid.Cols.Add(new iGColPattern { Key = "a", Width = 50 });
         grid.Cols.Add(new iGColPattern { Key = "b", Width = 50 });
         grid.Rows.Count = 2;
         grid.Cells[0, 0].Value = "plain";
         return grid;
      }

      [Fact]
      public void UpdatesAreBatchedIntoOneRepaint()
      {
         using (var grid = NewGrid())
         {
            // Gives the control a handle so Invalidated events can be counted.
            grid.CreateControl();
            int repaints = 0;
            grid.Invalidated += (sender, e) => repaints++;
            grid.BeginUpdate();
            grid.BeginUpdate();
            grid.Cols[0].Width = 70;
            grid.Cells[1, 1].Value = "x";
            grid.EndUpdate();
            // The inner EndUpdate leaves the outer bracket open, so nothing has repainted yet.
            Assert.Equal(0, repaints);
            grid.EndUpdate();
            Assert.Equal(1, repaints);
         }
      }

      [Fact]
      public void DynamicContentsReplaceWhatACellShows()
      {
         var grid = NewGrid();
         // e.Text arrives as the stored value plain, so cell 0,0 reads 0/0:plain.
         grid.CellDynamicContents += (sender, e) => e.Text = e.RowIndex + "/" + e.ColIndex + ":" + e.Text;
         Assert.Equal("0/0:plain", grid.Cells[0, 0].Text);
      }

      [Fact]
      public void ToolTipTextIsAskedForWhenThePointerEntersACell()
      {
         var grid = NewGrid();
         new Form().Controls.Add(grid);
         var asked = "";
         grid.RequestCellToolTipText += (sender, e) => { asked += e.RowIndex + "," + e.ColIndex + ";"; e.Text = "tip"; };
         grid.RequestColHdrToolTipText += (sender, e) => asked += "header " + e.ColIndex + ";";
         // The header covers y 0 to 19, row 0 y 20 to 39 and row 1 y 40 to 59; the columns span x
         // 0 to 49 and 50 to 99, so (60,45) is row 1, column 1.
         Deliver(grid, "OnMouseMove", new MouseEventArgs(MouseButtons.None, 0, 60, 45, 0));
         // (70,50) stays in the same cell, so no second request is raised.
         Deliver(grid, "OnMouseMove", new MouseEventArgs(MouseButtons.None, 0, 70, 50, 0));
         // (10,5) lies in the header of column 0, so the header handler is asked instead.
         Deliver(grid, "OnMouseMove", new MouseEventArgs(MouseButtons.None, 0, 10, 5, 0));
         Assert.Equal("1,1;header 0;", asked);
      }
   }
}
