''' <summary>
''' A stand-in for a COM host: no COM container runs here, so this form plays the container's
''' part. It holds a GridControl, sets it up through IGridControl, sinks its four events and
''' writes their arguments to the console.
''' </summary>
Public Module ExampleHost
    ''' <summary>
    ''' Declaring the field WithEvents is what binds the four Handles subs below, and it binds them
    ''' when the field is assigned a new GridControl.
    ''' </summary>
    Private WithEvents oControl As GridControl

    Public Sub Main()
        Dim oForm As New Form With {.Text = "GridControl host", .Width = 560, .Height = 320}
        oControl = New GridControl With {.Dock = DockStyle.Fill}
        oForm.Controls.Add(oControl)

        ' Setup goes through the interface, as a COM host would call it, with 1-based indices: the
        ' columns are numbered in the order they are added, so 4 is "done" and 5 is "fruit".
        Dim oGrid As IGridControl = oControl
        ' Paired with the EndUpdate call after the last row, so the whole build sits between the
        ' two.
        oGrid.BeginUpdate()
        oGrid.AddCol("item", "Item", 140)
        oGrid.AddCol("qty", "Quantity", 70)
        oGrid.AddCol("due", "Due", 90)
        oGrid.AddCol("done", "Done", 50)
        oGrid.AddCol("fruit", "Fruit", 100)
        oGrid.ColDefaultCellCheckBox(4) = True
        ' The list is created under the key "fruit" before items go into it, and column 5 then
        ' refers to it by that same key.
        oGrid.CombosAdd("fruit")
        ' The shown text comes first and the stored value second, so a cell holding "A" shows
        ' "Apple".
        oGrid.ComboAddItem("fruit", "Apple", "A")
        oGrid.ComboAddItem("fruit", "Pear", "P")
        oGrid.ComboAddItem("fruit", "Plum", "L")
        oGrid.ColDefaultCellCtrlKey(5) = "fruit"

        ' Each AddRow appends, so rows are numbered in the order added: the group row is 1,
        ' "Basket" is 2, the loop fills 3 to 5 and "Loose item" is 6.
        oGrid.AddRow(bGroupRow:=True)
        oGrid.CellValueAsString(1, 1) = "Orders"
        oGrid.AddRow(eTreeButton:=ERowTreeButton.igRowTreeButtonVisible)
        oGrid.CellValueAsString(2, 1) = "Basket"
        ' The loop counter is also the row index; for row 4 it writes "Item 2", quantity 40 and a
        ' due day of 4.
        For lRow As Integer = 3 To 5
            oGrid.AddRow(btLevel:=1, eTreeButton:=ERowTreeButton.igRowTreeButtonHidden)
            oGrid.CellValueAsString(lRow, 1) = "Item " & (lRow - 2)
            oGrid.CellValueAsLong(lRow, 2) = lRow * 10
            oGrid.CellValueAsDate(lRow, 3) = New Date(2026, 12, lRow)
            ' Stores the value "P", which the "fruit" list shows as "Pear".
            oGrid.CellValueAsString(lRow, 5) = "P"
        Next
        oGrid.AddRow()
        oGrid.CellValueAsString(6, 1) = "Loose item"
        oGrid.CellCheckState(6, 4) = True
        oGrid.EndUpdate()
        ' Called after EndUpdate; the CurCellChange handler writes "CurCellChange 3, 1" before the
        ' form runs.
        oGrid.SetCurCell(3, 1)

        Application.Run(oForm)
    End Sub

    Private Sub oControl_CurCellChange(lRow As Integer, lCol As Integer) Handles oControl.CurCellChange
        Console.WriteLine("CurCellChange {0}, {1}", lRow, lCol)
    End Sub

    ''' <summary>
    ''' The handler leaves eResult as it arrived, so the grid goes on with the result it proposed.
    ''' </summary>
    Private Sub oControl_BeforeCommitEdit(lRow As Integer, lCol As Integer, ByRef eResult As EEditResults, sNewText As String, sNewValue As String) Handles oControl.BeforeCommitEdit
        Console.WriteLine("BeforeCommitEdit {0}, {1}, {2}, '{3}', '{4}'", lRow, lCol, eResult, sNewText, sNewValue)
    End Sub

    Private Sub oControl_AfterCommitEdit(lRow As Integer, lCol As Integer) Handles oControl.AfterCommitEdit
        Console.WriteLine("AfterCommitEdit {0}, {1}", lRow, lCol)
    End Sub

    ''' <summary>
    ''' sChar is passed ByRef and left unchanged here, so each typed character passes through as
    ''' typed.
    ''' </summary>
    Private Sub oControl_TextBoxFilterChar(lRow As Integer, lCol As Integer, ByRef sChar As String) Handles oControl.TextBoxFilterChar
        Console.WriteLine("TextBoxFilterChar {0}, {1}, '{2}'", lRow, lCol, sChar)
    End Sub
End Module
