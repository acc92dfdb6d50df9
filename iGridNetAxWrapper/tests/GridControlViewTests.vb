Imports EvteRio.Windows.iGridLib

''' <summary>
''' The grid on screen, through GridControl: two 60-pixel columns under a 20-pixel header, and
''' 20-pixel rows, so row r (1-based) lies from y = 20 * r down.
''' </summary>
Public Class GridControlViewTests
    Private ReadOnly oControl As New GridControl()
    Private ReadOnly oGrid As IGridControl = oControl
    ''' <summary>
    ''' Clicks and paints go to the inner grid at pixel positions.
    ''' </summary>
    Private ReadOnly oInner As iGrid = InnerGrid(oControl)

    ''' <summary>
    ''' With the 20-pixel header and rows, row 1 spans y 20 to 39 and row 2 spans y 40 to 59, while
    ''' column 1 spans x 0 to 59 and column 2 spans x 60 to 119.
    ''' </summary>
    Public Sub New()
        oGrid.DefaultRowHeight = 20
        oGrid.AddCol("a", "A", 60)
        oGrid.AddCol("b", "B", 60)
    End Sub

    <Fact>
    Public Sub ClickMakesACellCurrentReported1Based()
        oGrid.AddRow()
        oGrid.AddRow()
        Dim lReported As Integer() = Nothing
        AddHandler oControl.CurCellChange, Sub(lRow, lCol) lReported = {lRow, lCol}
        ' x 90 is in column 2 and y 50 is in row 2.
        Click(oInner, 90, 50)
        Assert.Equal({2, 2}, {oGrid.CurRow, oGrid.CurCol})
        Assert.Equal({2, 2}, lReported)
    End Sub

    <Fact>
    Public Sub ClickOnACheckBoxTogglesIt()
        oGrid.ColDefaultCellCheckBox(2) = True
        oGrid.AddRow()
        ' x 90, y 30 is the check box cell in row 1; the first click checks it and a second click
        ' clears it.
        Click(oInner, 90, 30)
        Assert.True(oGrid.CellCheckState(1, 2))
        Click(oInner, 90, 30)
        Assert.False(oGrid.CellCheckState(1, 2))
    End Sub

    <Fact>
    Public Sub TreeButtonCollapsesAndExpandsChildren()
        ' Row 1 has the tree button, rows 2 and 3 are its children at level 1, and row 4 is back
        ' at level 0.
        oGrid.AddRow(eTreeButton:=ERowTreeButton.igRowTreeButtonVisible)
        oGrid.AddRow(btLevel:=1)
        oGrid.AddRow(btLevel:=1)
        oGrid.AddRow()
        ' x 8 in row 1 hits the tree button; once rows 2 and 3 are collapsed, y 50 reaches row 4,
        ' and after expanding it reaches row 2 again.
        Click(oInner, 8, 30)
        Assert.False(oGrid.RowExpanded(1))
        Click(oInner, 30, 50)
        Assert.Equal(4, oGrid.CurRow)
        Click(oInner, 8, 30)
        Click(oInner, 30, 50)
        Assert.Equal(2, oGrid.CurRow)
    End Sub

    <Fact>
    Public Sub RowModeHighlightsTheWholeRow()
        oGrid.AddRow()
        oGrid.SetCurCell(1, 1)
        ' Outside row mode, only cell 1,1 is highlighted, so x 90 in column 2 of that row keeps
        ' the grid's back colour.
        Assert.Equal(oInner.BackColor.ToArgb(), PixelAt(90, 30).ToArgb())
        oGrid.RowMode = True
        Assert.Equal(SystemColors.Highlight.ToArgb(), PixelAt(90, 30).ToArgb())
    End Sub

    <Fact>
    Public Sub RightToLeftLaysColumnsOutFromTheRight()
        oGrid.AddRow()
        oGrid.RTL = True
        ' In right-to-left, column 1 takes the 60 pixels at the right edge and column 2 the 60
        ' before them.
        Click(oInner, oInner.ClientSize.Width - 10, 30)
        Assert.Equal(1, oGrid.CurCol)
        Click(oInner, oInner.ClientSize.Width - 70, 30)
        Assert.Equal(2, oGrid.CurCol)
    End Sub

    Private Function PixelAt(ByVal x As Integer, ByVal y As Integer) As Color
        ' Paints the grid onto a bitmap through OnPaint and reads one pixel; the Using block
        ' disposes the bitmap and the Graphics.
        Using oBitmap As New Bitmap(oInner.Width, oInner.Height), g As Graphics = Graphics.FromImage(oBitmap)
            Deliver(oInner, "OnPaint", New PaintEventArgs(g, oInner.ClientRectangle))
            Return oBitmap.GetPixel(x, y)
        End Using
    End Function
End Class
