Imports System.Reflection
Imports EvteRio.Windows.iGridLib

''' <summary>
''' Reaches the grid inside a GridControl and hands it input as Windows Forms delivers it, through
''' the protected On... methods.
''' </summary>
Friend Module GridInput
    Public Function InnerGrid(ByVal oControl As GridControl) As iGrid
        Return CType(oControl.Controls(0), iGrid)
    End Function

    Public Sub Deliver(ByVal oTarget As Control, ByVal sMethod As String, ByVal oArgs As EventArgs)
        GetType(Control).GetMethod(sMethod, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oTarget, {oArgs})
    End Sub

    Public Sub Click(ByVal oTarget As Control, ByVal x As Integer, ByVal y As Integer)
        Deliver(oTarget, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    Public Sub PressKey(ByVal oTarget As Control, ByVal eKey As Keys)
        Deliver(oTarget, "OnKeyDown", New KeyEventArgs(eKey))
    End Sub

    Public Sub TypeChar(ByVal oTarget As Control, ByVal c As Char)
        Deliver(oTarget, "OnKeyPress", New KeyPressEventArgs(c))
    End Sub
End Module
