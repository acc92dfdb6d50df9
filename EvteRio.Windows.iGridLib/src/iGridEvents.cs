/*
 * Declares the handler signatures and argument types of the grid's events. Cell events carry a row
 * and a column index, header events a column index, and scroll bar button events a button index.
 * These have internal setters, so only code in the library can set them. Members with public
 * setters carry data back: a handler writes text, a size, a value or an edit result, and the grid
 * uses what the handlers leave, as the dynamic contents test shows for Text.
 */
namespace EvteRio.Windows.iGridLib
{
   using System;
   using System.Drawing;

   /// <summary>
   /// The four mouse and click delegates share one argument type that names only the button; the
   /// draw delegate adds a drawing surface and bounds.
   /// </summary>
   public delegate void iGScrollBarCustomButtonMouseMoveEventHandler(object sender, iGScrollBarCustomButtonEventArgs e);
   public delegate void iGScrollBarCustomButtonClickEventHandler(object sender, iGScrollBarCustomButtonEventArgs e);
   public delegate void iGScrollBarCustomButtonMouseDownUpEventHandler(object sender, iGScrollBarCustomButtonEventArgs e);
   public delegate void iGScrollBarCustomButtonMouseEnterLeaveEventHandler(object sender, iGScrollBarCustomButtonEventArgs e);
   public delegate void iGScrollBarCustomButtonDrawEventHandler(object sender, iGScrollBarCustomButtonDrawEventArgs e);
   public delegate void iGCellDynamicContentsEventHandler(object sender, iGCellDynamicContentsEventArgs e);
   public delegate void iGCustomDrawCellGetWidthEventHandler(object sender, iGCustomDrawCellGetWidthEventArgs e);
   public delegate void iGCustomDrawCellGetHeightEventHandler(object sender, iGCustomDrawCellGetHeightEventArgs e);
   public delegate void iGRequestCellToolTipTextEventHandler(object sender, iGRequestCellToolTipTextEventArgs e);
   public delegate void iGRequestColHdrToolTipTextEventHandler(object sender, iGRequestColHdrToolTipTextEventArgs e);
   public delegate void iGRequestElemControlToolTipTextEventHandler(object sender, iGRequestElemControlToolTipTextEventArgs e);
   public delegate void iGCustomDrawColHdrEventHandler(object sender, iGCustomDrawColHdrEventArgs e);
   public delegate void iGCustomDrawColHdrGetWidthEventHandler(object sender, iGCustomDrawColHdrGetWidthEventArgs e);
   public delegate void iGCustomDrawColHdrGetHeightEventHandler(object sender, iGCustomDrawColHdrGetHeightEventArgs e);
   public delegate void iGCustomGroupValueEventHandler(object sender, iGCustomGroupValueEventArgs e);
   public delegate void iGBeforeCommitEditEventHandler(object sender, iGBeforeCommitEditEventArgs e);
   public delegate void iGAfterCommitEditEventHandler(object sender, iGAfterCommitEditEventArgs e);
   public delegate void iGTextBoxFilterCharEventHandler(object sender, iGTextBoxFilterCharEventArgs e);

   /// <summary>
   /// Read back through iGBeforeCommitEditEventArgs.Result after the handlers run.
   /// </summary>
   public enum iGEditResult { Cancel = 0, Commit = 1, Proceed = 2 }

   /// <summary>The custom scroll bar button concerned, by its index.</summary>
   public class iGScrollBarCustomButtonEventArgs : EventArgs
   {
      public int ButtonIndex { get; internal set; }
   }

   public class iGScrollBarCustomButtonDrawEventArgs : iGScrollBarCustomButtonEventArgs
   {
      /// <summary>
      /// Graphics and Bounds are supplied by the library, so the handler draws the button there.
      /// </summary>
      public Graphics Graphics { get; internal set; }
      public Rectangle Bounds { get; internal set; }
   }

   public class iGCellEventArgs : EventArgs
   {
      /// <summary>
      /// Both indices are positions in the grid's row and column lists; in the tool tip test, a
      /// point in the second cell of the second row gives row 1, column 1.
      /// </summary>
      public int RowIndex { get; internal set; }
      public int ColIndex { get; internal set; }
   }

   /// <summary>Text starts as the cell's own text; what the handlers leave is shown.</summary>
   public class iGCellDynamicContentsEventArgs : iGCellEventArgs
   {
      public string Text { get; set; }
   }

   public class iGCustomDrawCellGetWidthEventArgs : iGCellEventArgs
   {
      /// <summary>
      /// The setter is public, so the handler writes the width here, unlike the indices.
      /// </summary>
      public int Width { get; set; }
   }

   public class iGCustomDrawCellGetHeightEventArgs : iGCellEventArgs
   {
      /// <summary>
      /// The setter is public, so the handler writes the height here.
      /// </summary>
      public int Height { get; set; }
   }

   /// <summary>Text starts empty; a tool tip is shown only when the handlers fill it.</summary>
   public class iGRequestCellToolTipTextEventArgs : iGCellEventArgs
   {
      public string Text { get; set; }
   }

   public class iGRequestElemControlToolTipTextEventArgs : iGCellEventArgs
   {
      /// <summary>
      /// Same pattern as the cell tool tip: the handler fills Text.
      /// </summary>
      public string Text { get; set; }
   }

   public class iGCustomGroupValueEventArgs : iGCellEventArgs
   {
      /// <summary>
      /// The setter is public, so a handler supplies the value here.
      /// </summary>
      public object Value { get; set; }
   }

   public class iGColEventArgs : EventArgs
   {
      /// <summary>
      /// The column whose header is concerned; in the tool tip test, a point above the first column
      /// gives 0.
      /// </summary>
      public int ColIndex { get; internal set; }
   }

   public class iGRequestColHdrToolTipTextEventArgs : iGColEventArgs
   {
      public string Text { get; set; }
   }

   public class iGCustomDrawColHdrEventArgs : iGColEventArgs
   {
      public Graphics Graphics { get; internal set; }
      public Rectangle Bounds { get; internal set; }
   }

   public class iGCustomDrawColHdrGetWidthEventArgs : iGColEventArgs
   {
      /// <summary>
      /// The setter is public, so the handler writes the header width here.
      /// </summary>
      public int Width { get; set; }
   }

   public class iGCustomDrawColHdrGetHeightEventArgs : iGColEventArgs
   {
      /// <summary>
      /// The setter is public, so the handler writes the header height here.
      /// </summary>
      public int Height { get; set; }
   }

   /// <summary>Result starts as Commit; a handler may set Cancel or Proceed.</summary>
   public class iGBeforeCommitEditEventArgs : iGCellEventArgs
   {
      /// <summary>
      /// Only the library sets NewText, while a handler may replace NewValue.
      /// </summary>
      public string NewText { get; internal set; }
      public object NewValue { get; set; }
      public iGDropDownListItem NewDropDownControlItem { get; internal set; }
      public iGEditResult Result { get; set; }
   }

   /// <summary>
   /// Carries only the cell's row and column indices.
   /// </summary>
   public class iGAfterCommitEditEventArgs : iGCellEventArgs
   {
   }

   /// <summary>A handler may change Char; the null character is not typed.</summary>
   public class iGTextBoxFilterCharEventArgs : iGCellEventArgs
   {
      public char Char { get; set; }
   }
}
