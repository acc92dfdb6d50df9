Imports EvteRio.Windows.iGridLib

''' <summary>Editing through GridControl, with the host's handlers deciding each commit.</summary>
Public Class GridControlEditTests
    Private ReadOnly oControl As New GridControl()
    Private ReadOnly oGrid As IGridControl = oControl
    ''' <summary>
    ''' Key and mouse input goes straight to the inner grid and its TextBox, while results are read
    ''' back through IGridControl.
    ''' </summary>
    Private ReadOnly oInner As iGrid = InnerGrid(oControl)
    ''' <summary>
    ''' The BeforeCommitEdit handler copies this into eResult on every commit, so a test sets it
    ''' before it starts editing.
    ''' </summary>
    Private eHostResult As EEditResults = EEditResults.igEditResCommit
    Private ReadOnly oReported As New List(Of String)

    Public Sub New()
        oGrid.AddCol("a", "A", 60)
        oGrid.AddRow()
        oGrid.CellValueAsString(1, 1) = "old"
        AddHandler oControl.BeforeCommitEdit,
            Sub(lRow As Integer, lCol As Integer, ByRef eResult As EEditResults, sNewText As String, sNewValue As String)
                ' The arguments are logged before eResult is overwritten, so the entry shows the
                ' result the grid proposed.
                oReported.Add(String.Format("before {0},{1} {2} {3} {4}", lRow, lCol, eResult, sNewText, sNewValue))
                eResult = eHostResult
            End Sub
        AddHandler oControl.AfterCommitEdit, Sub(lRow, lCol) oReported.Add(String.Format("after {0},{1}", lRow, lCol))
        ' Cell 1,1 is made current so that typing and keys act on it.
        oGrid.SetCurCell(1, 1)
    End Sub

    <Fact>
    Public Sub TypedEditIsCommittedAndReported()
        ' The first character goes to the grid and opens the editor with it; later characters go
        ' to the editor's TextBox.
        TypeChar(oInner, "h"c)
        TypeChar(oInner.TextBox, "i"c)
        Assert.Equal("hi", oGrid.TextEditText)
        PressKey(oInner.TextBox, Keys.Enter)
        ' With a committed text edit, sNewText and sNewValue are both the typed "hi", and "after"
        ' follows "before".
        Assert.Equal({"before 1,1 igEditResCommit hi hi", "after 1,1"}, oReported)
        Assert.Equal("hi", oGrid.CellValueAsString(1, 1))
        Assert.False(oInner.TextBox.Visible)
    End Sub

    <Fact>
    Public Sub HostCancelKeepsTheOldValue()
        ' On cancel the cell keeps "old" and the editor closes, yet only the "before" entry is
        ' logged.
        eHostResult = EEditResults.igEditResCancel
        ' F2 opens the editor without typing, so the text is set directly.
        PressKey(oInner, Keys.F2)
        oGrid.TextEditText = "new"
        PressKey(oInner.TextBox, Keys.Enter)
        Assert.Equal("old", oGrid.CellValueAsString(1, 1))
        Assert.False(oInner.TextBox.Visible)
        Assert.Single(oReported)
    End Sub

    <Fact>
    Public Sub HostProceedKeepsTheEditorOpen()
        ' On proceed, Tab neither closes the editor nor writes the cell.
        eHostResult = EEditResults.igEditResProceed
        PressKey(oInner, Keys.F2)
        oGrid.TextEditText = "new"
        PressKey(oInner.TextBox, Keys.Tab)
        Assert.True(oInner.TextBox.Visible)
        Assert.Equal("new", oGrid.TextEditText)
        Assert.Equal("old", oGrid.CellValueAsString(1, 1))
    End Sub

    <Fact>
    Public Sub HostFiltersTypedCharacters()
        AddHandler oControl.TextBoxFilterChar,
            Sub(lRow As Integer, lCol As Integer, ByRef sChar As String)
                If (sChar = "a") Then sChar = "b"
                If (sChar = "x") Then sChar = ""
            End Sub
        ' The first character is filtered too, though it is typed to the grid: "a" becomes "b",
        ' "x" is dropped and "c" passes, giving "bc".
        TypeChar(oInner, "a"c)
        TypeChar(oInner.TextBox, "x"c)
        TypeChar(oInner.TextBox, "c"c)
        Assert.Equal("bc", oGrid.TextEditText)
    End Sub

    <Fact>
    Public Sub DropDownChoiceStoresTheValueAndShowsTheText()
        oGrid.CombosAdd("fruit")
        oGrid.ComboAddItem("fruit", "Apple", "A")
        oGrid.ComboAddItem("fruit", "Pear", "P")
        oGrid.CellCtrlKey(1, 1) = "fruit"
        ' F4 opens the list as a ListBox inside the inner grid.
        PressKey(oInner, Keys.F4)
        Dim oList As ListBox = oInner.Controls.OfType(Of ListBox)().Single()
        ' A y of one item height plus 2 lands in the second item, "Pear", so the commit carries
        ' the text "Pear" and the value "P".
        Deliver(oList, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, oList.ItemHeight + 2, 0))
        Assert.Equal({"before 1,1 igEditResCommit Pear P", "after 1,1"}, oReported)
        Assert.Equal("P", oGrid.CellValueAsString(1, 1))
        Assert.Equal("Pear", oGrid.CellText(1, 1))
        Assert.False(oList.Visible)
    End Sub
End Class
