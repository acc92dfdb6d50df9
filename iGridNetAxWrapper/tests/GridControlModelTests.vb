''' <summary>The grid's data model, called through IGridControl as a COM host calls it.</summary>
Public Class GridControlModelTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts from an empty grid.
    ''' </summary>
    Private ReadOnly oGrid As IGridControl = New GridControl()

    Private Sub AddCols()
        oGrid.AddCol("name", "Name", 80)
        ' The fourth argument 40 acts as a floor: the width set to 10 below reads back as 40.
        oGrid.AddCol("qty", "Qty", 50, 40)
        oGrid.AddCol("day", "Day", 70)
    End Sub

    <Fact>
    Public Sub ColumnsKeepKeysWidthsVisibilityAndOrder()
        AddCols()
        Assert.Equal(3, oGrid.ColCount)
        Assert.Equal("qty", oGrid.ColKey(2))
        Assert.Equal(3, oGrid.ColIndex("day"))
        oGrid.ColWidth(2) = 10
        Assert.Equal(40, oGrid.ColWidth(2))
        oGrid.ColVisible(1) = False
        Assert.False(oGrid.ColVisible(1))
        ' Moving "day" to position 1 shifts the others right, so "name" takes 2 and "qty" takes 3.
        oGrid.ColPos(3) = 1
        Assert.Equal({1, 2, 3}, {oGrid.ColPos(3), oGrid.ColPos(1), oGrid.ColPos(2)})
        ' Growing to 5 and then shrinking to 2 keeps the first two keys, so columns go from the
        ' end.
        oGrid.ColCount = 5
        Assert.Equal(5, oGrid.ColCount)
        oGrid.ColCount = 2
        Assert.Equal({"name", "qty"}, {oGrid.ColKey(1), oGrid.ColKey(2)})
    End Sub

    <Fact>
    Public Sub RowsAreAddedInsertedAndGrouped()
        AddCols()
        oGrid.DefaultRowHeight = 22
        oGrid.AddRow()
        oGrid.AddRow()
        oGrid.CellValueAsString(1, 1) = "first"
        oGrid.CellValueAsString(2, 1) = "second"
        ' Inserts a group row at 2 with level 1, pushing "second" to row 3 and leaving row 2 with
        ' no value.
        oGrid.AddRow(2, True, 1)
        Assert.Equal(3, oGrid.RowCount)
        Assert.Equal({"first", Nothing, "second"}, {oGrid.CellValueAsString(1, 1), oGrid.CellValueAsString(2, 1), oGrid.CellValueAsString(3, 1)})
        Assert.Equal(1, oGrid.RowLevel(2))
        ' The inserted row takes the 22 set as DefaultRowHeight.
        Assert.Equal(22, oGrid.RowHeight(2))
        ' A group row is one band: a click over the second column reaches its first cell.
        Click(InnerGrid(CType(oGrid, GridControl)), 100, 55)
        Assert.Equal({2, 1}, {oGrid.CurRow, oGrid.CurCol})
        ' Setting RowCount lower drops rows, here down to the first.
        oGrid.RowCount = 1
        Assert.Equal(1, oGrid.RowCount)
    End Sub

    <Fact>
    Public Sub ValuesOfEachTypeComeBack()
        AddCols()
        oGrid.AddRow()
        ' 29 February is a leap day, which the date must keep through the round trip.
        Dim dDay As New Date(2024, 2, 29)
        oGrid.CellValueAsString(1, 1) = "apple"
        oGrid.CellValueAsLong(1, 2) = 42
        oGrid.CellValueAsDate(1, 3) = dDay
        Assert.Equal("apple", oGrid.CellText(1, 1))
        Assert.Equal(42, oGrid.CellValueAsLong(1, 2))
        Assert.Equal("42", oGrid.CellText(1, 2))
        Assert.Equal(dDay, oGrid.CellValueAsDate(1, 3))
        ' The cell that held "apple" takes a Boolean and gives it back.
        oGrid.CellValueAsBoolean(1, 1) = True
        Assert.True(oGrid.CellValueAsBoolean(1, 1))
    End Sub

    <Fact>
    Public Sub CurrentCellIsReported1Based()
        AddCols()
        oGrid.AddRow()
        oGrid.AddRow()
        Dim lReported As Integer() = Nothing
        AddHandler CType(oGrid, GridControl).CurCellChange, Sub(lRow, lCol) lReported = {lRow, lCol}
        ' Before any current cell is set, CurRow reads -1.
        Assert.Equal(-1, oGrid.CurRow)
        oGrid.SetCurCell(2, 3)
        Assert.Equal({2, 3}, {oGrid.CurRow, oGrid.CurCol})
        Assert.Equal({2, 3}, lReported)
    End Sub

    <Fact>
    Public Sub ComboCellsStoreValuesAndShowTexts()
        AddCols()
        oGrid.CombosAdd("fruit")
        oGrid.ComboAddItem("fruit", "Apple", "A")
        oGrid.ComboAddItem("fruit", "Pear")
        ' The index is 0-based: "Pear", added second and without a value, is found at 1, and a
        ' value not in the list gives -1.
        Assert.Equal(1, oGrid.ComboValueIndex("fruit", "Pear"))
        Assert.Equal(-1, oGrid.ComboValueIndex("fruit", "Plum"))
        oGrid.ColDefaultCellCtrlKey(1) = "fruit"
        oGrid.AddRow()
        oGrid.CellValueAsString(1, 1) = "A"
        Assert.Equal("Apple", oGrid.CellText(1, 1))
        ' Items added later show in the cells that use the list.
        oGrid.CellCtrlKey(1, 2) = "fruit"
        oGrid.CellValueAsString(1, 2) = "P"
        ' The cell already held "P"; once "Plum" is added with that value, the cell shows "Plum".
        oGrid.ComboAddItem("fruit", "Plum", "P")
        Assert.Equal("Plum", oGrid.CellText(1, 2))
        oGrid.ComboClear("fruit")
        ' With the list empty, the cell shows its raw value "A".
        Assert.Equal("A", oGrid.CellText(1, 1))
    End Sub

    <Fact>
    Public Sub CheckBoxCellsStartUncheckedAndReplaceAList()
        AddCols()
        oGrid.CombosAdd("fruit")
        oGrid.ColDefaultCellCheckBox(2) = True
        oGrid.AddRow()
        Assert.True(oGrid.CellCheckBox(1, 2))
        ' A new row in a check-box column gets a box holding "False", so it starts unchecked.
        Assert.Equal("False", oGrid.CellValueAsString(1, 2))
        oGrid.CellCtrlKey(1, 1) = "fruit"
        oGrid.CellValueAsString(1, 1) = "x"
        oGrid.CellCheckBox(1, 1) = True
        Assert.True(oGrid.CellCheckBox(1, 1))
        ' Made a check box, the cell holding list value "x" reads as unchecked.
        Assert.False(oGrid.CellValueAsBoolean(1, 1))
        oGrid.CellCheckState(1, 1) = True
        Assert.True(oGrid.CellCheckState(1, 1))
        oGrid.CellCheckBox(1, 1) = False
        Assert.False(oGrid.CellCheckBox(1, 1))
    End Sub

    <Fact>
    Public Sub ColoursTravelAsOleColours()
        AddCols()
        oGrid.AddRow()
        ' &HFF is 00BBGGRR with only the red byte set.
        oGrid.CellBackColor(1, 1) = &HFF
        Assert.Equal(&HFF, oGrid.CellBackColor(1, 1))
        ' &H80000000 plus index 15 is the system colour Control, which the inner grid shows at
        ' cell 0,0, its 0-based cell 1,1.
        oGrid.CellForeColor(1, 1) = &H8000000F
        Assert.Equal(&H8000000F, oGrid.CellForeColor(1, 1))
        Assert.Equal(SystemColors.Control, InnerGrid(CType(oGrid, GridControl)).Cells(0, 0).ForeColor)
        ' &HFF00 is green alone and comes back unchanged.
        oGrid.GridLineColor = &HFF00
        Assert.Equal(&HFF00, oGrid.GridLineColor)
    End Sub

    <Fact>
    Public Sub ColumnLayoutRoundTrips()
        AddCols()
        ' The layout string is taken before the changes and restored after, bringing width 80, the
        ' first order and visibility back.
        Dim sLayout As String = oGrid.LayoutCol
        oGrid.ColWidth(1) = 120
        oGrid.ColPos(1) = 3
        oGrid.ColVisible(2) = False
        oGrid.LayoutCol = sLayout
        Assert.Equal({80, 1, 2, 3}, {oGrid.ColWidth(1), oGrid.ColPos(1), oGrid.ColPos(2), oGrid.ColPos(3)})
        Assert.True(oGrid.ColVisible(2))
    End Sub
End Class
