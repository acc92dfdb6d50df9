namespace EvteRio.Windows.iGridLib
{
   using System;
   using System.Drawing;
   using System.Windows.Forms;

   public partial class iGrid
   {
      // The fields behind the event accessors in iGrid.cs.
      private iGScrollBarCustomButtonMouseMoveEventHandler vScrollBarCustomButtonMouseMove, hScrollBarCustomButtonMouseMove;
      private iGScrollBarCustomButtonClickEventHandler vScrollBarCustomButtonClick, hScrollBarCustomButtonClick;
      private iGScrollBarCustomButtonDrawEventHandler hScrollBarCustomButtonDrawForeground, hScrollBarCustomButtonDrawBackground;
      private iGScrollBarCustomButtonMouseDownUpEventHandler hScrollBarCustomButtonMouseDown, hScrollBarCustomButtonMouseUp;
      private iGScrollBarCustomButtonMouseEnterLeaveEventHandler hScrollBarCustomButtonMouseEnter, hScrollBarCustomButtonMouseLeave;
      private iGCellDynamicContentsEventHandler cellDynamicContents;
      private iGCustomDrawCellGetWidthEventHandler customDrawCellGetWidth;
      private iGCustomDrawCellGetHeightEventHandler customDrawCellGetHeight;
      private iGRequestCellToolTipTextEventHandler requestCellToolTipText;
      private iGRequestColHdrToolTipTextEventHandler requestColHdrToolTipText;
      private iGRequestElemControlToolTipTextEventHandler requestCellElemControlToolTipText, requestColHdrElemControlToolTipText;
      private iGCustomDrawColHdrEventHandler customDrawColHdrForeground, customDrawColHdrBackground;
      private iGCustomDrawColHdrGetWidthEventHandler customDrawColHdrGetWidth;
      private iGCustomDrawColHdrGetHeightEventHandler customDrawColHdrGetHeight;
      private iGCustomGroupValueEventHandler customGroupValue;

      private int updates;
      private iGCell curCell;
      private bool rowMode, scrollBarsStale;

      public iGrid()
      {
         SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
         BackColor = SystemColors.Window;
         Cols = new iGColCollection(this);
         Rows = new iGRowCollection(this);
         Cells = new iGCellCollection(this);
         DefaultRow = new iGRowPattern { Height = Font.Height + 5 };
         GridLines = new iGGridLines(this);
         LayoutObject = new iGLayout(this);
         InitView();
         InitEditing();
      }

      /// <summary>Raised whenever the current cell changes.</summary>
      public event EventHandler CurCellChanged;

      public iGColCollection Cols { get; }
      public iGRowCollection Rows { get; }
      public iGCellCollection Cells { get; }

      /// <summary>The pattern of the rows that Rows.Count adds; its Height is also the column header's.</summary>
      public iGRowPattern DefaultRow { get; }
      public iGGridLines GridLines { get; }
      public iGLayout LayoutObject { get; }

      /// <summary>Null when there is none.</summary>
      public iGCell CurCell => curCell;

      /// <summary>Highlights the current cell's whole row.</summary>
      public bool RowMode { get { return rowMode; } set { rowMode = value; Repaint(); } }

      /// <summary>Batches changes: no repaint until the last EndUpdate, and one then.</summary>
      public void BeginUpdate() => updates++;

      public void EndUpdate()
      {
         updates = Math.Max(updates - 1, 0);
         Repaint();
      }

      public void BeginInit() => BeginUpdate();
      public void EndInit() => EndUpdate();

      /// <summary>A negative index leaves the grid with no current cell.</summary>
      public void SetCurCell(int rowIndex, int colIndex) => SetCurCell(rowIndex < 0 || colIndex < 0 ? null : Cells[rowIndex, colIndex]);

      private void SetCurCell(iGCell cell)
      {
         if (cell == curCell || !CommitEdit()) return;
         curCell = cell;
         ScrollIntoView(cell);
         Repaint();
         CurCellChanged?.Invoke(this, EventArgs.Empty);
      }

      /// <summary>The scroll bars are brought up to date at the next paint, not at every change.</summary>
      internal void Repaint()
      {
         if (updates > 0) return;
         scrollBarsStale = true;
         Invalidate();
      }

      /// <summary>After rows or columns are dropped: a current cell among them is let go.</summary>
      internal void Changed()
      {
         if (curCell != null && (curCell.RowIndex < 0 || curCell.ColIndex < 0)) SetCurCell(null);
         Repaint();
      }

      internal string GetDynamicText(iGCell cell, string text)
      {
         if (cellDynamicContents == null) return text;
         var e = new iGCellDynamicContentsEventArgs { RowIndex = cell.RowIndex, ColIndex = cell.ColIndex, Text = text };
         cellDynamicContents(this, e);
         return e.Text;
      }
   }
}
