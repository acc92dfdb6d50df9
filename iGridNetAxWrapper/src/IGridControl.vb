' Defines the COM contract for the grid: building columns and rows, moving the current cell,
' tree-style expansion, colours and fonts, check boxes and combo lists. Rows and columns are
' addressed by integer indexes in indexed properties, and combos by string keys. No InterfaceType
' is given, so .NET exposes the interface as dual.
Imports System.Runtime.InteropServices

''' <summary>
''' The fixed Guid keeps the interface's COM identity stable; if it changes, clients built against
''' the old one stop binding.
''' </summary>
<Guid("DA84DD9F-C662-4BE9-BD6C-A258E2362437")>
Public Interface IGridControl
    <DispId(1001)> Sub BeginUpdate()
    <DispId(1002)> Sub EndUpdate()
    <DispId(1003)> Property RTL As Boolean

    ''' <summary>
    ''' COM callers may omit the trailing arguments; lMinWidth then defaults to -1 and bVisible to
    ''' True.
    ''' </summary>
    <DispId(1004)> Sub AddCol(sKey As String, sHeader As String, lWidth As Integer, Optional lMinWidth As Integer = -1, Optional bVisible As Boolean = True)
    <DispId(1005)> Sub AddRow(Optional lRowBefore As Integer = 0, Optional bGroupRow As Boolean = False, Optional btLevel As Byte = 0, Optional eTreeButton As ERowTreeButton = ERowTreeButton.igRowTreeButtonAbsent)

    <DispId(1006)> Property ColCount As Integer
    <DispId(1007)> Property RowCount As Integer

    ''' <summary>
    ''' Indexed properties carry no DispId attribute, so their dispatch ids are assigned
    ''' automatically rather than fixed here.
    ''' </summary>
    Property CellValueAsString(lRow As Integer, lCol As Integer) As String
    Property CellValueAsLong(lRow As Integer, lCol As Integer) As Integer
    Property CellValueAsDate(lRow As Integer, lCol As Integer) As Date

    Property ColKey(lCol As Integer) As String
    Property ColVisible(lCol As Integer) As Boolean
    Property ColWidth(lCol As Integer) As Integer

    ''' <summary>
    ''' CurCol and CurRow are read-only, so the current cell is moved only through SetCurCell, which
    ''' sets the row and column together.
    ''' </summary>
    <DispId(1015)> ReadOnly Property CurCol As Integer
    <DispId(1016)> ReadOnly Property CurRow As Integer
    <DispId(1017)> Sub SetCurCell(lRow As Integer, lCol As Integer)

    <DispId(1018)> Property DefaultRowHeight As Integer

    Property RowExpanded(lRow As Integer) As Boolean
    Property RowHeight(lRow As Integer) As Integer
    Property RowLevel(lRow As Integer) As Integer
    Property RowVisible(lRow As Integer) As Boolean
    <DispId(1023)> Property RowMode As Boolean
    <DispId(1024)> Sub CollapseAllRows()
    <DispId(1025)> Sub ExpandAllRows()

    <DispId(1026)> Property GridLineColor As Integer

    Property CellBackColor(lRow As Integer, lCol As Integer) As Integer
    Property CellForeColor(lRow As Integer, lCol As Integer) As Integer
    <DispId(1029)> Sub SetFont(sName As String, lSize As Integer)
    <DispId(1030)> Sub SetCellFont(lRow As Integer, lCol As Integer, sName As String, lSize As Integer, bBold As Boolean, bItalic As Boolean, bStrikeThrough As Boolean, bUnderline As Boolean)

    Property CellCheckBox(lRow As Integer, lCol As Integer) As Boolean
    Property CellCheckState(lRow As Integer, lCol As Integer) As Boolean

    ReadOnly Property CellText(lRow As Integer, lCol As Integer) As String
    <DispId(1034)> Property TextEditText As String

    ''' <summary>
    ''' This property is write-only, so a cell's control key can be assigned but not read back
    ''' through this interface.
    ''' </summary>
    WriteOnly Property CellCtrlKey(lRow As Integer, lCol As Integer) As String
    <DispId(1036)> Sub CombosAdd(sKey As String)
    ''' <summary>
    ''' sItemValue may be omitted, in which case Nothing is passed.
    ''' </summary>
    <DispId(1037)> Sub ComboAddItem(sComboKey As String, sItemText As String, Optional sItemValue As String = Nothing)
    <DispId(1038)> Sub ComboClear(sComboKey As String)
    ''' <summary>
    ''' Looks up an item by its value, not by its text, within the combo named by sComboKey.
    ''' </summary>
    <DispId(1039)> Function ComboValueIndex(sComboKey As String, sItemValue As String) As Integer

    WriteOnly Property ColDefaultCellCtrlKey(lCol As Integer) As String
    WriteOnly Property ColDefaultCellCheckBox(lCol As Integer) As Boolean

    Property CellValueAsBoolean(lRow As Integer, lCol As Integer) As Boolean

    ReadOnly Property ColIndex(sKey As String) As Integer
    Property ColPos(lCol As Integer) As Integer

    Property ComboAutoWidth(sComboKey As String) As Boolean
    Property ComboMaxHeightInItems(sComboKey As String) As Integer
    <DispId(1047)> Property LayoutCol As String
End Interface
