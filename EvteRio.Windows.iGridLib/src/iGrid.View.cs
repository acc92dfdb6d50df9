/*
 * Draws the grid and maps mouse points and keys onto its cells. ShownRows and ShownCols pick what
 * can appear, dropping hidden rows, collapsed subtrees and hidden columns. ShownCells lays these
 * out in unmirrored coordinates shifted by the scroll bars, GetParts splits a cell into tree
 * button, check box, combo button and text, and ToClient mirrors the result for right-to-left.
 * Painting, hit testing, editor placement and tool tips all use this chain, so a layout change
 * moves all of them together. Scroll bar ranges are recomputed at paint once Repaint marks them
 * stale, and at once on resize or before scrolling to a cell.
 */
namespace EvteRio.Windows.iGridLib
{
   using System;
   using System.Collections.Generic;
   using System.Drawing;
   using System.Windows.Forms;

   public partial class iGrid
   {
      /// <summary>The indent of a tree level, and the room of a tree button.</summary>
      private const int LevelIndent = 16;
      /// <summary>
      /// Side of a drawn check box in pixels; GetParts centers it vertically.
      /// </summary>
      private const int CheckBoxSize = 13;

      /// <summary>
      /// Both bars stay hidden until UpdateScrollBars finds that the content does not fit.
      /// </summary>
      private readonly VScrollBar vBar = new VScrollBar { Visible = false };
      private readonly HScrollBar hBar = new HScrollBar { Visible = false };
      private readonly ToolTip toolTip = new ToolTip();
      /// <summary>
      /// Names the part under the pointer; a tool tip text is requested only when this changes, and
      /// OnMouseLeave clears it.
      /// </summary>
      private string hoverTarget;

      /// <summary>A shown cell with its bounds before mirroring, as the painting and the hit testing see it.</summary>
      private struct CellBox
      {
         public iGCell Cell;
         public Rectangle Bounds;
         /// <summary>
         /// HoldsTree marks the first shown column, which holds the tree indent and button. LastRow
         /// and LastCol select the last-row and last-column line colours in OnPaint.
         /// </summary>
         public bool HoldsTree, LastRow, LastCol;
      }

      /// <summary>The parts of a cell, before mirroring; an empty one is absent.</summary>
      private struct CellParts
      {
         /// <summary>
         /// A check box cell gets no Text part, and other cells get no CheckBox part.
         /// </summary>
         public Rectangle TreeButton, CheckBox, ComboButton, Text;
      }

      private void InitView()
      {
         // Scrolling only needs a repaint, because the layout reads the bar values on every pass.
         vBar.ValueChanged += (sender, e) => Invalidate();
         hBar.ValueChanged += (sender, e) => Invalidate();
         Controls.Add(vBar);
         Controls.Add(hBar);
      }

      private int HeaderHeight => DefaultRow.Height;
      /// <summary>
      /// Mirroring is measured from this width, so the columns end at the vertical bar's left edge.
      /// </summary>
      private int ViewWidth => ClientSize.Width - (vBar.Visible ? vBar.Width : 0);
      private bool Mirrored => RightToLeft == RightToLeft.Yes;

      /// <summary>
      /// Shown columns follow Cols.order, while a row's cells are still reached by col.Index.
      /// </summary>
      private List<iGCol> ShownCols() => Cols.order.FindAll(col => col.Visible);

      /// <summary>The visible rows that no collapsed row before them hides.</summary>
      private List<iGRow> ShownRows()
      {
         var shown = new List<iGRow>();
         // Rows deeper than this level are hidden; int.MaxValue hides nothing.
         int hideBelow = int.MaxValue;
         foreach (var row in Rows.items)
         {
            // A collapsed row at level 1 sets the limit to 1, so its level-2 and deeper
            // descendants are skipped until a row at level 1 or less resets it.
            if (row.Level > hideBelow) continue;
            // The limit is set before Visible is checked, so the collapse of a hidden row still
            // hides its children.
            hideBelow = row.Expanded ? int.MaxValue : row.Level;
            if (row.Visible) shown.Add(row);
         }
         return shown;
      }

      /// <summary>Lays the columns out from the right when RightToLeft is Yes.</summary>
      private Rectangle ToClient(Rectangle bounds) =>
         Mirrored && !bounds.IsEmpty ? new Rectangle(ViewWidth - bounds.Right, bounds.Y, bounds.Width, bounds.Height) : bounds;

      /// <summary>
      /// Yields lazily, row by row, only for rows overlapping the band between the header and the
      /// client bottom; every call rebuilds the shown rows and columns.
      /// </summary>
      private IEnumerable<CellBox> ShownCells()
      {
         var cols = ShownCols();
         var rows = ShownRows();
         if (cols.Count == 0) yield break;
         int width = 0;
         foreach (var col in cols) width += col.Width;
         // The scroll offset is subtracted here, so rows scrolled away get positions under the
         // header or above it and fail the test below.
         int y = HeaderHeight - vBar.Value;
         foreach (var row in rows)
         {
            // With a 20-pixel header, 20-pixel rows and scroll 30, the first row spans -10 to 10
            // and is skipped. The second spans 10 to 30 and is kept, though half of it lies under
            // the header, which OnPaint draws over it.
            if (y + row.Height > HeaderHeight && y < ClientSize.Height)
            {
               int x = -hBar.Value;
               bool group = row.type == iGRowType.Group;
               foreach (var col in cols)
               {
                  // A group row is one band across all columns with the cell of the first.
                  yield return new CellBox
                  {
                     Cell = row.cells[col.Index],
                     Bounds = new Rectangle(x, y, group ? width : col.Width, row.Height),
                     HoldsTree = col == cols[0],
                     LastRow = row == rows[rows.Count - 1],
                     LastCol = group || col == cols[cols.Count - 1],
                  };
                  // A group row yields one box only, spanning the total width of the shown
                  // columns; its other cells are never shown.
                  if (group) break;
                  x += col.Width;
               }
            }
            y += row.Height;
         }
      }

      private CellParts GetParts(CellBox box)
      {
         var parts = new CellParts();
         var rest = box.Bounds;
         if (box.HoldsTree)
         {
            // One LevelIndent per level, plus one more when the row has a tree button slot at all,
            // even an invisible one. At level 2 with a visible button the indent is 48, and the
            // button takes the last 16 pixels of it.
            int indent = box.Cell.row.Level * LevelIndent + (box.Cell.row.treeButton == iGTreeButtonState.Absent ? 0 : LevelIndent);
            if (box.Cell.row.treeButton == iGTreeButtonState.Visible) parts.TreeButton = new Rectangle(rest.X + indent - LevelIndent, rest.Y, LevelIndent, rest.Height);
            rest.X += indent;
            rest.Width -= indent;
         }
         if (box.Cell.DropDownList != null)
         {
            // The combo button is as wide as a vertical scroll bar and sits at the right of the
            // remaining space, inset one pixel top and bottom.
            int width = SystemInformation.VerticalScrollBarWidth;
            parts.ComboButton = new Rectangle(rest.Right - width, rest.Y + 1, width, rest.Height - 2);
            rest.Width -= width;
         }
         if (box.Cell.Type == iGCellType.CheckBox)
         {
            // MiddleCenter centers the check box in the remaining space; any other alignment puts
            // it 2 pixels in from the leading edge.
            int x = box.Cell.ImageAlign == iGContentAlignment.MiddleCenter ? rest.X + (rest.Width - CheckBoxSize) / 2 : rest.X + 2;
            parts.CheckBox = new Rectangle(x, rest.Y + (rest.Height - CheckBoxSize) / 2, CheckBoxSize, CheckBoxSize);
         }
         else
         {
            parts.Text = rest;
         }
         return parts;
      }

      private CellBox? HitCell(Point point)
      {
         // Points over the header hit no cell, even where a scrolled row lies under it.
         if (point.Y < HeaderHeight) return null;
         foreach (var box in ShownCells())
         {
            // The bounds are mirrored before the test because the point is in client coordinates.
            if (ToClient(box.Bounds).Contains(point)) return box;
         }
         return null;
      }

      /// <summary>Where a cell lies while it is shown, or null.</summary>
      private CellBox? ShownBox(iGCell cell)
      {
         // Null when the cell is scrolled out of view, hidden, inside a collapsed subtree, or any
         // cell of a group row but the first column's.
         foreach (var box in ShownCells())
         {
            if (box.Cell == cell) return box;
         }
         return null;
      }

      private iGCol HitColHdr(Point point)
      {
         int x = -hBar.Value;
         foreach (var col in ShownCols())
         {
            // Header boxes use the same scroll offset and display order as the cells.
            if (point.Y < HeaderHeight && ToClient(new Rectangle(x, 0, col.Width, HeaderHeight)).Contains(point)) return col;
            x += col.Width;
         }
         return null;
      }

      /// <summary>
      /// The value's text is compared with "True" ignoring case, so the bool true and the strings
      /// "true" and "TRUE" count as checked.
      /// </summary>
      private static bool IsChecked(object value) => string.Equals(Convert.ToString(value), bool.TrueString, StringComparison.OrdinalIgnoreCase);

      protected override void OnPaint(PaintEventArgs e)
      {
         base.OnPaint(e);
         // Stale bars are refreshed before any layout, because ShownCells reads their values.
         if (scrollBarsStale) UpdateScrollBars();
         var g = e.Graphics;
         var flags = TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix | (Mirrored ? TextFormatFlags.Right | TextFormatFlags.RightToLeft : 0);
         foreach (var box in ShownCells())
         {
            var cell = box.Cell;
            // In RowMode every cell of the current cell's row takes the highlight.
            bool current = cell == curCell || rowMode && curCell != null && cell.row == curCell.row;
            // The highlight comes first, then the cell's own colour, then the control colour for
            // group rows, then the grid's background.
            var back = current ? SystemColors.Highlight : !cell.BackColor.IsEmpty ? cell.BackColor : cell.row.type == iGRowType.Group ? SystemColors.Control : BackColor;
            var fore = current ? SystemColors.HighlightText : !cell.ForeColor.IsEmpty ? cell.ForeColor : ForeColor;
            var bounds = ToClient(box.Bounds);
            using (var brush = new SolidBrush(back)) g.FillRectangle(brush, bounds);
            var parts = GetParts(box);
            if (!parts.TreeButton.IsEmpty)
            {
               var button = ToClient(parts.TreeButton);
               // An 8-by-8 square sits 3 pixels in and is centered vertically; the horizontal
               // stroke draws a minus, and a collapsed row adds the vertical stroke to make a
               // plus.
               var square = new Rectangle(button.X + 3, button.Y + (button.Height - 9) / 2, 8, 8);
               int middle = square.Y + 4;
               g.FillRectangle(SystemBrushes.Window, square);
               g.DrawRectangle(SystemPens.ControlDark, square);
               g.DrawLine(SystemPens.ControlText, square.X + 2, middle, square.Right - 2, middle);
               if (!cell.row.Expanded) g.DrawLine(SystemPens.ControlText, square.X + 4, square.Y + 2, square.X + 4, square.Bottom - 2);
            }
            if (!parts.CheckBox.IsEmpty) ControlPaint.DrawCheckBox(g, ToClient(parts.CheckBox), IsChecked(cell.Value) ? ButtonState.Checked | ButtonState.Flat : ButtonState.Flat);
            if (!parts.ComboButton.IsEmpty) ControlPaint.DrawComboButton(g, ToClient(parts.ComboButton), ButtonState.Normal);
            if (!parts.Text.IsEmpty) TextRenderer.DrawText(g, cell.Text, cell.Font ?? Font, Rectangle.Inflate(ToClient(parts.Text), -2, 0), fore, flags);
            // Each cell draws its own bottom and trailing lines, and the last row and column use
            // their own colours.
            using (var pen = new Pen(box.LastRow ? GridLines.HorizontalLastRow.Color : GridLines.Horizontal.Color))
               g.DrawLine(pen, bounds.Left, bounds.Bottom - 1, bounds.Right - 1, bounds.Bottom - 1);
            using (var pen = new Pen(box.LastCol ? GridLines.VerticalLastCol.Color : GridLines.Vertical.Color))
            {
               // When mirrored, the trailing edge is the left side.
               int x = Mirrored ? bounds.Left : bounds.Right - 1;
               g.DrawLine(pen, x, bounds.Top, x, bounds.Bottom - 1);
            }
         }
         // Headers are drawn after the cells so that they cover rows partly scrolled under them.
         int left = -hBar.Value;
         foreach (var col in ShownCols())
         {
            var bounds = ToClient(new Rectangle(left, 0, col.Width, HeaderHeight));
            g.FillRectangle(SystemBrushes.Control, bounds);
            ControlPaint.DrawBorder3D(g, bounds, Border3DStyle.Etched, Border3DSide.Right | Border3DSide.Bottom);
            TextRenderer.DrawText(g, col.Text, Font, Rectangle.Inflate(bounds, -3, 0), SystemColors.ControlText, flags);
            left += col.Width;
         }
      }

      /// <summary>
      /// A resize refreshes the bars at once instead of waiting for the next paint.
      /// </summary>
      protected override void OnSizeChanged(EventArgs e)
      {
         base.OnSizeChanged(e);
         UpdateScrollBars();
      }

      protected override void OnRightToLeftChanged(EventArgs e)
      {
         base.OnRightToLeftChanged(e);
         // A repaint is enough, because mirroring is applied at draw time and hit time.
         Invalidate();
      }

      /// <summary>Shows a scroll bar where the rows or the columns do not fit.</summary>
      private void UpdateScrollBars()
      {
         scrollBarsStale = false;
         int width = 0, height = 0;
         foreach (var col in ShownCols()) width += col.Width;
         foreach (var row in ShownRows()) height += row.Height;
         bool needH = false, needV = false;
         // Each bar takes room from the other, so two passes are needed. The first pass may find a
         // vertical bar needed, which narrows the width and can call for a horizontal bar; the
         // second pass then rechecks the vertical bar against the shorter height.
         for (int pass = 0; pass < 2; pass++)
         {
            needV = height > ClientSize.Height - HeaderHeight - (needH ? hBar.Height : 0);
            needH = width > ClientSize.Width - (needV ? vBar.Width : 0);
         }
         // Each bar is shortened by the other's thickness when both are shown; the bounds are set
         // even for a hidden bar.
         vBar.Bounds = new Rectangle(ClientSize.Width - vBar.Width, 0, vBar.Width, ClientSize.Height - (needH ? hBar.Height : 0));
         hBar.Bounds = new Rectangle(0, ClientSize.Height - hBar.Height, ClientSize.Width - (needV ? vBar.Width : 0), hBar.Height);
         // The vertical view leaves out the header, so rows scroll only beneath it.
         SetBar(vBar, needV, height, vBar.Height - HeaderHeight);
         SetBar(hBar, needH, width, hBar.Width);
      }

      private static void SetBar(ScrollBar bar, bool needed, int content, int view)
      {
         bar.Visible = needed;
         // With Maximum at content minus one and LargeChange equal to the view, the top reachable
         // Value is content minus view. 500 pixels of rows in a 200-pixel view scroll from 0 to
         // 300.
         bar.Maximum = Math.Max(content - 1, 0);
         bar.LargeChange = Math.Max(view, 1);
         bar.SmallChange = 16;
         // A hidden bar is reset to 0 so the content does not stay offset; a shown bar is clamped
         // into its new range.
         ScrollTo(bar, needed ? bar.Value : 0);
      }

      /// <summary>
      /// Clamps to 0 through Maximum minus LargeChange plus one.
      /// </summary>
      private static void ScrollTo(ScrollBar bar, int value) => bar.Value = Math.Max(0, Math.Min(value, bar.Maximum - bar.LargeChange + 1));

      /// <summary>Scrolls so that the span from start, of the given size, is in view.</summary>
      private static void Reveal(ScrollBar bar, int start, int size)
      {
         // Scrolls as little as needed. A view of 200 at value 100 with a span from 350 to 370
         // moves to 170, which puts the span's end at the view's bottom.
         if (start < bar.Value) ScrollTo(bar, start);
         else if (start + size > bar.Value + bar.LargeChange) ScrollTo(bar, start + size - bar.LargeChange);
      }

      private void ScrollIntoView(iGCell cell)
      {
         if (cell == null) return;
         // Bars are refreshed first so that Reveal clamps against the current range.
         UpdateScrollBars();
         int y = 0, x = 0, colIndex = cell.ColIndex;
         foreach (var row in ShownRows())
         {
            // y is the total height of the shown rows before this one. A row that is not shown is
            // never matched, so nothing scrolls.
            if (row == cell.row) Reveal(vBar, y, row.Height);
            y += row.Height;
         }
         foreach (var col in ShownCols())
         {
            if (col.Index == colIndex) Reveal(hBar, x, col.Width);
            x += col.Width;
         }
      }

      protected override void OnMouseWheel(MouseEventArgs e)
      {
         base.OnMouseWheel(e);
         // Each 120-unit wheel notch scrolls MouseWheelScrollLines rows of the default height, so
         // one notch down with 3 lines and 20-pixel rows scrolls 60 pixels. Integer division turns
         // smaller deltas into no scroll at all.
         ScrollTo(vBar, vBar.Value - e.Delta / 120 * SystemInformation.MouseWheelScrollLines * DefaultRow.Height);
      }

      protected override void OnMouseDown(MouseEventArgs e)
      {
         base.OnMouseDown(e);
         // If a BeforeCommitEdit handler answers Proceed, the editor stays open and the click does
         // nothing more.
         if (!CommitEdit()) return;
         Focus();
         var box = HitCell(e.Location);
         if (box == null) return;
         var cell = box.Value.Cell;
         var parts = GetParts(box.Value);
         // An empty rectangle contains no point, so cells without a tree button fall through to
         // the next test.
         if (ToClient(parts.TreeButton).Contains(e.Location))
         {
            // Toggling expansion leaves the current cell and the value unchanged.
            cell.row.Expanded = !cell.row.Expanded;
            return;
         }
         SetCurCell(cell);
         // The check box and the combo button act only if this cell is current after SetCurCell,
         // so a single click can select a cell and toggle it.
         if (curCell != cell) return;
         if (ToClient(parts.CheckBox).Contains(e.Location)) cell.Value = !IsChecked(cell.Value);
         else if (ToClient(parts.ComboButton).Contains(e.Location)) OpenDropDown();
      }

      protected override void OnMouseDoubleClick(MouseEventArgs e)
      {
         base.OnMouseDoubleClick(e);
         var box = HitCell(e.Location);
         // Only a double click on the cell that is already current starts an edit, beginning from
         // its shown text.
         if (box != null && box.Value.Cell == curCell) BeginEdit(curCell.Text);
      }

      /// <summary>Asks for a tool tip text when the pointer enters a cell, a column header or a combo button.</summary>
      protected override void OnMouseMove(MouseEventArgs e)
      {
         base.OnMouseMove(e);
         // The target is a string key, so moving within one part keeps the tool tip, and entering
         // another part requests a new text.
         string target = null, text = "";
         var col = HitColHdr(e.Location);
         var box = HitCell(e.Location);
         var cell = box?.Cell;
         bool onCombo = box != null && ToClient(GetParts(box.Value).ComboButton).Contains(e.Location);
         // A header hit is checked before a cell hit.
         if (col != null) target = "header " + col.Index;
         else if (cell != null) target = (onCombo ? "combo " : "cell ") + cell.RowIndex + " " + cell.ColIndex;
         if (target == hoverTarget) return;
         hoverTarget = target;
         if (col != null)
         {
            var args = new iGRequestColHdrToolTipTextEventArgs { ColIndex = col.Index, Text = "" };
            requestColHdrToolTipText?.Invoke(this, args);
            text = args.Text;
         }
         else if (onCombo)
         {
            var args = new iGRequestElemControlToolTipTextEventArgs { RowIndex = cell.RowIndex, ColIndex = cell.ColIndex, Text = "" };
            requestCellElemControlToolTipText?.Invoke(this, args);
            text = args.Text;
         }
         else if (cell != null)
         {
            var args = new iGRequestCellToolTipTextEventArgs { RowIndex = cell.RowIndex, ColIndex = cell.ColIndex, Text = "" };
            requestCellToolTipText?.Invoke(this, args);
            text = args.Text;
         }
         // A null or empty text hides the tool tip; any other text shows 20 pixels below the
         // pointer.
         if (string.IsNullOrEmpty(text)) toolTip.Hide(this);
         else toolTip.Show(text, this, e.X, e.Y + 20);
      }

      protected override void OnMouseLeave(EventArgs e)
      {
         base.OnMouseLeave(e);
         // Cleared so that re-entering the same part requests its text again.
         hoverTarget = null;
         toolTip.Hide(this);
      }

      protected override bool IsInputKey(Keys keyData)
      {
         // Only the key code is tested, so these keys with Shift, Ctrl or Alt also reach
         // OnKeyDown.
         switch (keyData & Keys.KeyCode)
         {
            case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right:
            case Keys.Home: case Keys.End: case Keys.PageUp: case Keys.PageDown: case Keys.Enter:
               return true;
         }
         return base.IsInputKey(keyData);
      }

      protected override void OnKeyDown(KeyEventArgs e)
      {
         base.OnKeyDown(e);
         // A page is the number of default-height rows that fit below the header, at least 1, so
         // 220 pixels with 20-pixel rows gives 11. side swaps Left and Right when mirrored.
         int page = Math.Max(1, (ClientSize.Height - HeaderHeight) / Math.Max(DefaultRow.Height, 1)), side = Mirrored ? -1 : 1;
         // Home and End step by Rows.Count, and the clamp in MoveCurCell turns that step into the
         // first or last shown row.
         if (e.KeyCode == Keys.F4 || e.Alt && e.KeyCode == Keys.Down) OpenDropDown();
         else if (e.KeyCode == Keys.F2 || e.KeyCode == Keys.Enter) BeginEdit(curCell?.Text);
         else if (e.KeyCode == Keys.Space && curCell?.Type == iGCellType.CheckBox) curCell.Value = !IsChecked(curCell.Value);
         else if (e.KeyCode == Keys.Up) MoveCurCell(-1, 0);
         else if (e.KeyCode == Keys.Down) MoveCurCell(1, 0);
         else if (e.KeyCode == Keys.PageUp) MoveCurCell(-page, 0);
         else if (e.KeyCode == Keys.PageDown) MoveCurCell(page, 0);
         else if (e.KeyCode == Keys.Home) MoveCurCell(-Rows.Count, 0);
         else if (e.KeyCode == Keys.End) MoveCurCell(Rows.Count, 0);
         else if (e.KeyCode == Keys.Left) MoveCurCell(0, -side);
         else if (e.KeyCode == Keys.Right) MoveCurCell(0, side);
      }

      /// <summary>Moves the current cell over the shown rows and columns.</summary>
      private void MoveCurCell(int rowStep, int colStep)
      {
         var rows = ShownRows();
         var cols = ShownCols();
         if (rows.Count == 0 || cols.Count == 0) return;
         // With no current cell, every move lands on the first shown row and column. Otherwise the
         // position is clamped into the shown range; a current row that is not shown gives IndexOf
         // -1, so the step counts from just before the first row.
         int row = curCell == null ? 0 : Math.Max(0, Math.Min(rows.Count - 1, rows.IndexOf(curCell.row) + rowStep));
         // Cols[curCell.ColIndex] finds the column object so that its display position can be
         // looked up.
         int col = curCell == null ? 0 : Math.Max(0, Math.Min(cols.Count - 1, cols.IndexOf(Cols[curCell.ColIndex]) + colStep));
         SetCurCell(rows[row].cells[cols[col].Index]);
      }
   }
}
