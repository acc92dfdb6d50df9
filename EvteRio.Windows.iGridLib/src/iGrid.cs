/*
 * Exposes the grid's public events for custom scroll-bar buttons, dynamic cell contents,
 * custom-draw size queries, tooltip requests, custom-draw column headers and custom grouping. Each
 * event uses explicit add and remove accessors that pass the handler straight to a camel-cased
 * field of the same name with += and -=, so the public event only subscribes and unsubscribes. The
 * Category and Description attributes group and describe each event in the Windows Forms
 * designer's property grid.
 */
namespace EvteRio.Windows.iGridLib
{
   using System.ComponentModel;
   using System.ComponentModel.Design.Serialization;
   using System.Drawing.Design;
   using System.Drawing.Drawing2D;
   using System.Windows.Forms;
   using System.Xml.Serialization;

   public partial class iGrid : Control, ISupportInitialize
   {
      /// <summary>
      /// The vertical-bar events follow the same pattern as the horizontal ones below, but only
      /// mouse-move and click are declared here.
      /// </summary>
      [Category("Scroll Bars")]
      [Description("Occurs when the mouse pointer passes over a custom button of the vertical scroll bar.")]
      public event iGScrollBarCustomButtonMouseMoveEventHandler VScrollBarCustomButtonMouseMove
      {
         // With a delegate field, += appends the handler, so a handler added twice is called
         // twice, and -= removes one occurrence per call.
         add { vScrollBarCustomButtonMouseMove += value; }
         remove { vScrollBarCustomButtonMouseMove -= value; }
      }

      /// <summary>
      /// The click event has its own handler type, separate from the mouse-down and mouse-up
      /// events.
      /// </summary>
      [Category("Scroll Bars")]
      [Description("Occurs when a custom button of the vertical scroll bar is clicked.")]
      public event iGScrollBarCustomButtonClickEventHandler VScrollBarCustomButtonClick
      {
         add { vScrollBarCustomButtonClick += value; }
         remove { vScrollBarCustomButtonClick -= value; }
      }

      /// <summary>
      /// HScrollBarCustomButtonDrawForeground and HScrollBarCustomButtonDrawBackground share
      /// iGScrollBarCustomButtonDrawEventHandler, so one method can subscribe to both, each event
      /// with its own field.
      /// </summary>
      [Category("Scroll Bars")]
      [Description("Occurs when the foreground of a custom button of the horizontal scroll bar is redrawn.")]
      public event iGScrollBarCustomButtonDrawEventHandler HScrollBarCustomButtonDrawForeground
      {
         add { hScrollBarCustomButtonDrawForeground += value; }
         remove { hScrollBarCustomButtonDrawForeground -= value; }
      }

      [Category("Scroll Bars")]
      [Description("Occurs when the background of a custom button of the horizontal scroll bar is redrawn.")]
      public event iGScrollBarCustomButtonDrawEventHandler HScrollBarCustomButtonDrawBackground
      {
         add { hScrollBarCustomButtonDrawBackground += value; }
         remove { hScrollBarCustomButtonDrawBackground -= value; }
      }

      /// <summary>
      /// HScrollBarCustomButtonMouseDown and HScrollBarCustomButtonMouseUp share
      /// iGScrollBarCustomButtonMouseDownUpEventHandler, and each keeps its own field.
      /// </summary>
      [Category("Scroll Bars")]
      [Description("Occurs when the mouse pointer is over a custom button of the horizontal scroll bar and a mouse button is pressed.")]
      public event iGScrollBarCustomButtonMouseDownUpEventHandler HScrollBarCustomButtonMouseDown
      {
         add { hScrollBarCustomButtonMouseDown += value; }
         remove { hScrollBarCustomButtonMouseDown -= value; }
      }

      [Category("Scroll Bars")]
      [Description("Occurs when the mouse pointer is over a custom button of the horizontal scroll bar and a mouse button is released.")]
      public event iGScrollBarCustomButtonMouseDownUpEventHandler HScrollBarCustomButtonMouseUp
      {
         add { hScrollBarCustomButtonMouseUp += value; }
         remove { hScrollBarCustomButtonMouseUp -= value; }
      }

      /// <summary>
      /// HScrollBarCustomButtonMouseEnter and HScrollBarCustomButtonMouseLeave share
      /// iGScrollBarCustomButtonMouseEnterLeaveEventHandler, and each keeps its own field.
      /// </summary>
      [Category("Scroll Bars")]
      [Description("Occurs when the mouse pointer enters a custom button of the horizontal scroll bar.")]
      public event iGScrollBarCustomButtonMouseEnterLeaveEventHandler HScrollBarCustomButtonMouseEnter
      {
         add { hScrollBarCustomButtonMouseEnter += value; }
         remove { hScrollBarCustomButtonMouseEnter -= value; }
      }

      [Category("Scroll Bars")]
      [Description("Occurs when the mouse pointer leaves a custom button of the horizontal scroll bar.")]
      public event iGScrollBarCustomButtonMouseEnterLeaveEventHandler HScrollBarCustomButtonMouseLeave
      {
         add { hScrollBarCustomButtonMouseLeave += value; }
         remove { hScrollBarCustomButtonMouseLeave -= value; }
      }

      /// <summary>
      /// On the horizontal bar, mouse-move and click complete the ten custom-button events declared
      /// in this file.
      /// </summary>
      [Category("Scroll Bars")]
      [Description("Occurs when the mouse pointer passes over a custom button of the horizontal scroll bar.")]
      public event iGScrollBarCustomButtonMouseMoveEventHandler HScrollBarCustomButtonMouseMove
      {
         add { hScrollBarCustomButtonMouseMove += value; }
         remove { hScrollBarCustomButtonMouseMove -= value; }
      }

      [Category("Scroll Bars")]
      [Description("Occurs when a custom button of the horizontal scroll bar is clicked.")]
      public event iGScrollBarCustomButtonClickEventHandler HScrollBarCustomButtonClick
      {
         add { hScrollBarCustomButtonClick += value; }
         remove { hScrollBarCustomButtonClick -= value; }
      }

      /// <summary>
      /// The description says handlers supply the cell's displayed text and image on demand, in
      /// place of fixed values.
      /// </summary>
      [Category("Cell Appearance")]
      [Description("Occurs when iGrid needs to get the text and image which are displayed in a cell. Use this event to dynamically specify them.")]
      public event iGCellDynamicContentsEventHandler CellDynamicContents
      {
         add { cellDynamicContents += value; }
         remove { cellDynamicContents -= value; }
      }

      /// <summary>
      /// This width query and the height query below are raised while column widths or row heights
      /// are adjusted, so a custom-draw cell can report the size its content needs.
      /// </summary>
      [Category("Cell Appearance")]
      [Description("Occurs when the grid requires the width necessary to display all the contents of a custom draw cell entirely (occurs while column width adjusting).")]
      public event iGCustomDrawCellGetWidthEventHandler CustomDrawCellGetWidth
      {
         add { customDrawCellGetWidth += value; }
         remove { customDrawCellGetWidth -= value; }
      }

      [Category("Cell Appearance")]
      [Description("Occurs when the grid requires the height necessary to display all the contents of a custom draw cell entirely (occurs while row height adjusting).")]
      public event iGCustomDrawCellGetHeightEventHandler CustomDrawCellGetHeight
      {
         add { customDrawCellGetHeight += value; }
         remove { customDrawCellGetHeight -= value; }
      }

      /// <summary>
      /// Cells and column headers each have their own tooltip request event with a distinct handler
      /// type.
      /// </summary>
      [Category("ToolTips")]
      [Description("Occurs when the mouse pointer enters a cell, and iGrid is determining whether a tool tip should be displayed for this cell.")]
      public event iGRequestCellToolTipTextEventHandler RequestCellToolTipText
      {
         add { requestCellToolTipText += value; }
         remove { requestCellToolTipText -= value; }
      }

      [Category("ToolTips")]
      [Description("Occurs when the mouse pointer enters a column header, and iGrid is determining whether a tool tip should be displayed for this column header.")]
      public event iGRequestColHdrToolTipTextEventHandler RequestColHdrToolTipText
      {
         add { requestColHdrToolTipText += value; }
         remove { requestColHdrToolTipText -= value; }
      }

      /// <summary>
      /// RequestCellElemControlToolTipText and RequestColHdrElemControlToolTipText share
      /// iGRequestElemControlToolTipTextEventHandler, so one method can serve elementary controls
      /// in both cells and column headers.
      /// </summary>
      [Category("ToolTips")]
      [Description("Occurs when the mouse pointer enters an elementary control (such as combo btton) in a cell, and iGrid is determining whether a tool tip should be displayed for it.")]
      public event iGRequestElemControlToolTipTextEventHandler RequestCellElemControlToolTipText
      {
         add { requestCellElemControlToolTipText += value; }
         remove { requestCellElemControlToolTipText -= value; }
      }

      [Category("ToolTips")]
      [Description("Occurs when the mouse pointer enters a control (such as combo btton) in a column header, and iGrid is determining whether a tool tip should be displayed for it.")]
      public event iGRequestElemControlToolTipTextEventHandler RequestColHdrElemControlToolTipText
      {
         add { requestColHdrElemControlToolTipText += value; }
         remove { requestColHdrElemControlToolTipText -= value; }
      }

      /// <summary>
      /// CustomDrawColHdrForeground and CustomDrawColHdrBackground share
      /// iGCustomDrawColHdrEventHandler, with separate fields for the foreground and background
      /// passes.
      /// </summary>
      [Category("Column Header Appearance")]
      [Description("Occurs when the foreground of a custom draw column header is redrawn.")]
      public event iGCustomDrawColHdrEventHandler CustomDrawColHdrForeground
      {
         add { customDrawColHdrForeground += value; }
         remove { customDrawColHdrForeground -= value; }
      }

      [Category("Column Header Appearance")]
      [Description("Occurs when the background of a custom draw column header is redrawn.")]
      public event iGCustomDrawColHdrEventHandler CustomDrawColHdrBackground
      {
         add { customDrawColHdrBackground += value; }
         remove { customDrawColHdrBackground -= value; }
      }

      /// <summary>
      /// By its description, the width query is raised during column width adjusting and when sort
      /// info is drawn.
      /// </summary>
      [Category("Column Header Appearance")]
      [Description("Occurs when the grid requires the width necessary to display all the contents of a custom draw column header entirely (occurs while column width adjusting and drawing sort info).")]
      public event iGCustomDrawColHdrGetWidthEventHandler CustomDrawColHdrGetWidth
      {
         add { customDrawColHdrGetWidth += value; }
         remove { customDrawColHdrGetWidth -= value; }
      }

      /// <summary>
      /// By its description, the height query is raised while the header row height is adjusted.
      /// </summary>
      [Category("Column Header Appearance")]
      [Description("Occurs when the grid requires the height necessary to display all the contents of a custom draw column header entirely(occurs while header row height adjusting).")]
      public event iGCustomDrawColHdrGetHeightEventHandler CustomDrawColHdrGetHeight
      {
         add { customDrawColHdrGetHeight += value; }
         remove { customDrawColHdrGetHeight -= value; }
      }

      /// <summary>
      /// By its description, this event supplies the value used to group a cell in a column with
      /// custom grouping.
      /// </summary>
      [Category("Sorting and Grouping")]
      [Description("Occurs when the grid requires the custom group value of a cell in a column with custom grouping.")]
      public event iGCustomGroupValueEventHandler CustomGroupValue
      {
         add { customGroupValue += value; }
         remove { customGroupValue -= value; }
      }
   }
}
