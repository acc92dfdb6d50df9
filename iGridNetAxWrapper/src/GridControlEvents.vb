' Declares the callback signatures for grid events in two forms that share names and parameters:
' four delegates that are hidden from COM, and a dispatch interface that exposes the same four
' callbacks to COM clients under DispIds 1 to 4. Handlers return values through the ByRef
' parameters.
Imports System.Runtime.InteropServices

<ComVisible(False)>
Public Delegate Sub AfterCommitEditDelegate(lRow As Integer, lCol As Integer)

''' <summary>
''' Because eResult is passed by reference, a handler can assign a different EEditResults value that
''' the caller then sees.
''' </summary>
<ComVisible(False)>
Public Delegate Sub BeforeCommitEditDelegate(lRow As Integer, lCol As Integer, ByRef eResult As EEditResults, sNewText As String, sNewValue As String)

<ComVisible(False)>
Public Delegate Sub CurCellChangeDelegate(lRow As Integer, lCol As Integer)

<ComVisible(False)>
Public Delegate Sub TextBoxFilterCharDelegate(lRow As Integer, lCol As Integer, ByRef sChar As String)

''' <summary>
''' The interface is dispatch-only, so COM clients bind these members by DispId; renumbering them
''' breaks existing event sinks.
''' </summary>
<InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
<Guid("AED96646-1357-4F7D-B30D-ACF172127B6D")>
Public Interface IGridControlEvents
    <DispId(1)> Sub CurCellChange(lRow As Integer, lCol As Integer)
    <DispId(2)> Sub BeforeCommitEdit(lRow As Integer, lCol As Integer, ByRef eResult As EEditResults, sNewText As String, sNewValue As String)
    <DispId(3)> Sub AfterCommitEdit(lRow As Integer, lCol As Integer)
    ''' <summary>
    ''' sChar is ByRef, so a handler can replace the character being filtered.
    ''' </summary>
    <DispId(4)> Sub TextBoxFilterChar(lRow As Integer, lCol As Integer, ByRef sChar As String)

End Interface
