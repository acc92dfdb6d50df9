/*
 * Runs in-cell editing with a hidden text box and a hidden list box, both child controls of the
 * grid that are placed over the current cell when needed. BeginEdit or OpenDropDown sets editCell,
 * which stops a second editor from opening, and CloseEditor clears it and hides both controls. A
 * text edit ends in CommitEdit and a list pick ends in Choose, and both go through Commit and its
 * BeforeCommitEdit and AfterCommitEdit events. Characters typed into the grid start a text edit,
 * and every typed character passes TextBoxFilterChar.
 */
namespace EvteRio.Windows.iGridLib
{
   using System;
   using System.Drawing;
   using System.Windows.Forms;

   public partial class iGrid
   {
      /// <summary>
      /// Created once in InitEditing and reused for every edit; hidden while no text edit is open.
      /// </summary>
      private TextBoxEditor textBox;
      private DropDownListBox dropDown;

      /// <summary>The cell whose editor or drop-down list is open, or null.</summary>
      private iGCell editCell;

      /// <summary>The grid's in-cell text editor.</summary>
      public TextBox TextBox => textBox;

      /// <summary>
      /// Raised by Commit before anything is written. A handler may replace NewValue, or set Result
      /// to Proceed to keep the editor open; any result other than Commit or Proceed closes the
      /// editor without writing.
      /// </summary>
      public event iGBeforeCommitEditEventHandler BeforeCommitEdit;
      public event iGAfterCommitEditEventHandler AfterCommitEdit;
      public event iGTextBoxFilterCharEventHandler TextBoxFilterChar;

      private void InitEditing()
      {
         textBox = new TextBoxEditor(this) { Visible = false, BorderStyle = BorderStyle.None };
         // IntegralHeight is off so that the list keeps the exact height OpenDropDown computes
         // instead of rounding it to whole items.
         dropDown = new DropDownListBox(this) { Visible = false, IntegralHeight = false };
         Controls.Add(textBox);
         Controls.Add(dropDown);
      }

      /// <summary>Opens the text editor over the current cell when it is a text cell.</summary>
      private void BeginEdit(string text)
      {
         var cell = curCell;
         var box = ShownBox(cell);
         // Nothing opens while an editor is already open, while the cell is not shown, or for
         // check box cells and drop-down list cells.
         if (editCell != null || box == null || cell.Type != iGCellType.Text || cell.DropDownList != null) return;
         editCell = cell;
         // Only the text part is covered, so a tree button or indent in the first column stays
         // visible.
         var bounds = ToClient(GetParts(box.Value).Text);
         textBox.Font = cell.Font ?? Font;
         textBox.RightToLeft = RightToLeft;
         // The box sits one pixel in from each side and is centered at its own height; a 22-pixel
         // text part at y 40 with a 20-pixel box gives y 41.
         textBox.Bounds = new Rectangle(bounds.X + 1, bounds.Y + (bounds.Height - textBox.Height) / 2, bounds.Width - 2, textBox.Height);
         textBox.Text = text;
         // The caret goes to the end, so F2 or Enter edits after the existing text.
         textBox.SelectionStart = text.Length;
         textBox.Visible = true;
         textBox.Focus();
      }

      /// <summary>Opens the current cell's drop-down list under it, or above it where there is no room below.</summary>
      private void OpenDropDown()
      {
         var cell = curCell;
         var list = cell?.DropDownList;
         var box = ShownBox(cell);
         if (editCell != null || list == null || box == null) return;
         editCell = cell;
         var bounds = ToClient(box.Value.Bounds);
         int width = bounds.Width;
         dropDown.Items.Clear();
         foreach (var item in list.Items)
         {
            dropDown.Items.Add(item.Text);
            // With AutoWidth the list widens to the widest item plus scroll bar room and 6 pixels,
            // but never below the cell's width; an 80-pixel cell, a 90-pixel item and a 17-pixel
            // scroll bar give 113.
            if (list.AutoWidth) width = Math.Max(width, TextRenderer.MeasureText(item.Text, dropDown.Font).Width + SystemInformation.VerticalScrollBarWidth + 6);
         }
         // A value that matches no item gives -1, which leaves no item selected.
         dropDown.SelectedIndex = list.IndexOf(cell.Value);
         // Up to MaxVisibleRowCount items plus 4 pixels; 12 items, the default of 8 and 15-pixel
         // items give 124.
         int height = Math.Min(list.Items.Count, list.MaxVisibleRowCount) * dropDown.ItemHeight + 4;
         int top = bounds.Bottom + height <= ClientSize.Height ? bounds.Bottom : bounds.Top - height;
         // When mirrored the list's right edge meets the cell's right edge, so any extra width
         // grows leftward.
         dropDown.Bounds = new Rectangle(Mirrored ? bounds.Right - width : bounds.X, top, width, height);
         dropDown.Visible = true;
         dropDown.Focus();
      }

      /// <summary>
      /// Commits the open text editor, or closes the open drop-down list with no change; false
      /// when a BeforeCommitEdit handler chose Proceed and the editor stays open.
      /// </summary>
      private bool CommitEdit()
      {
         if (editCell == null) return true;
         // A visible list means the drop-down is the open editor, and it closes without writing;
         // otherwise the text box's text is both the new text and the new value.
         if (!dropDown.Visible) return Commit(textBox.Text, textBox.Text, null);
         CloseEditor();
         return true;
      }

      /// <summary>
      /// editCell is read first because CloseEditor clears it. The value is written only after the
      /// editors are hidden.
      /// </summary>
      private bool Commit(string text, object value, iGDropDownListItem item)
      {
         var cell = editCell;
         var e = new iGBeforeCommitEditEventArgs { RowIndex = cell.RowIndex, ColIndex = cell.ColIndex, NewText = text, NewValue = value, NewDropDownControlItem = item, Result = iGEditResult.Commit };
         BeforeCommitEdit?.Invoke(this, e);
         if (e.Result == iGEditResult.Proceed) return false;
         CloseEditor();
         if (e.Result == iGEditResult.Commit)
         {
            cell.Value = e.NewValue;
            AfterCommitEdit?.Invoke(this, new iGAfterCommitEditEventArgs { RowIndex = cell.RowIndex, ColIndex = cell.ColIndex });
         }
         return true;
      }

      /// <summary>Closes the editor and the list, keeping the cell's value.</summary>
      private void CloseEditor()
      {
         // Focus is read before the editors are hidden, and the grid takes focus back only when
         // focus was inside it, so a close from OnLeave does not pull focus back.
         bool hadFocus = ContainsFocus;
         editCell = null;
         textBox.Visible = dropDown.Visible = false;
         if (hadFocus) Focus();
      }

      /// <summary>
      /// Reached from the list's Enter key and from clicks. An index of -1, meaning nothing is
      /// selected or the click landed on no item, is ignored, and the list stays open.
      /// </summary>
      private void Choose(int index)
      {
         var items = editCell?.DropDownList?.Items;
         if (items != null && index >= 0 && index < items.Count) Commit(items[index].Text, items[index].Value, items[index]);
      }

      /// <summary>A typed character starts editing a text cell in its place.</summary>
      protected override void OnKeyPress(KeyPressEventArgs e)
      {
         base.OnKeyPress(e);
         // Control characters do not start an edit, and while an editor is open the key belongs to
         // that editor.
         if (char.IsControl(e.KeyChar) || editCell != null) return;
         BeginEdit("");
         // BeginEdit can decline, so the character is typed only when editCell was set; the edit
         // starts from empty text, which makes typing replace the old text.
         if (editCell != null) textBox.Type(e.KeyChar);
      }

      /// <summary>Focus that leaves the grid commits an open editor.</summary>
      protected override void OnLeave(EventArgs e)
      {
         base.OnLeave(e);
         CommitEdit();
      }

      private class TextBoxEditor : TextBox
      {
         private readonly iGrid grid;

         public TextBoxEditor(iGrid grid) { this.grid = grid; }

         /// <summary>Each typed character passes TextBoxFilterChar; one changed to the null character is not typed.</summary>
         public void Type(char c)
         {
            // editCell is read without a null check; both callers type only while an edit is open.
            var e = new iGTextBoxFilterCharEventArgs { RowIndex = grid.editCell.RowIndex, ColIndex = grid.editCell.ColIndex, Char = c };
            grid.TextBoxFilterChar?.Invoke(grid, e);
            if (e.Char != '\0') SelectedText = e.Char.ToString();
         }

         /// <summary>
         /// Enter, Escape and Tab are taken as input keys so that OnKeyDown receives them.
         /// </summary>
         protected override bool IsInputKey(Keys keyData) =>
            keyData == Keys.Enter || keyData == Keys.Escape || keyData == Keys.Tab || base.IsInputKey(keyData);

         protected override void OnKeyDown(KeyEventArgs e)
         {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.Escape) grid.CloseEditor();
            else if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.Tab) grid.CommitEdit();
            else return;
            // Suppressing the key press keeps Enter or Tab from reaching OnKeyPress and the text.
            e.SuppressKeyPress = true;
         }

         protected override void OnKeyPress(KeyPressEventArgs e)
         {
            base.OnKeyPress(e);
            // Handled presses and control characters keep the base text box behaviour, such as
            // Backspace; every printable character goes through Type so that the filter sees it.
            if (e.Handled || char.IsControl(e.KeyChar) || grid.editCell == null) return;
            Type(e.KeyChar);
            // Handled stops the text box from inserting the character a second time.
            e.Handled = true;
         }
      }

      private class DropDownListBox : ListBox
      {
         private readonly iGrid grid;

         public DropDownListBox(iGrid grid) { this.grid = grid; }

         protected override bool IsInputKey(Keys keyData) => keyData == Keys.Enter || keyData == Keys.Escape || base.IsInputKey(keyData);

         protected override void OnKeyDown(KeyEventArgs e)
         {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.Enter) grid.Choose(SelectedIndex);
            else if (e.KeyCode == Keys.Escape) grid.CloseEditor();
         }

         protected override void OnMouseClick(MouseEventArgs e)
         {
            base.OnMouseClick(e);
            grid.Choose(IndexFromPoint(e.Location));
         }
      }
   }
}
