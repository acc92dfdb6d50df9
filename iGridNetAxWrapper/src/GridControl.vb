' Wraps an iGrid control inside a WinForms UserControl so that COM and ActiveX hosts can drive it
' through IGridControl and receive its events. Row and column indices that cross the COM boundary
' are one-based. Methods subtract 1 before calling iGrid, and events add 1 to iGrid's zero-based
' indices. Drop-down lists live in a string-keyed dictionary, and CombosAdd must create a key
' before ComboAddItem, the control-key setters or the combo properties can use it. The shared
' registration functions write the extra registry entries that mark the class as an ActiveX
' control.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports EvteRio.Windows.iGridLib


''' <summary>
''' ClassInterfaceType.None stops a class interface from being generated, so COM clients reach calls
''' only through IGridControl and events only through IGridControlEvents.
''' </summary>
<Guid("FF5A1678-6C6E-4A41-9FAF-60C9580C6ED7"), _
 ClassInterface(ClassInterfaceType.None), _
 ComSourceInterfaces(GetType(IGridControlEvents)), _
 ProgId("iGridNetAxWrapper.GridControl")> _
Public Class GridControl
    Inherits UserControl
    Implements IGridControl

#Region " COM Registration Functions "

    ''' <summary>
    ''' Runs during COM registration, after the standard CLSID key has been written, and adds under
    ''' that key the subkeys an ActiveX host looks for.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub RegisterForCOM(ByVal aType As Type)
        ' The "B" format puts the GUID in braces, the form used for CLSID key names.
        Dim sGUIDBrac As String = "CLSID\" + aType.GUID.ToString("B")

        ' RegistryKey objects, each closed when its block ends, also when a step throws
        Using regKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(sGUIDBrac, True)

            ' The subkeys created here hold no values, so each handle is closed at once.
            regKey.CreateSubKey("Control").Close()

            'Register that this control is an ActiveX control
            regKey.CreateSubKey("Implemented Categories\" _
                                        + "{40FC6ED4-2438-11CF-A3D8-080036F12502}").Close()

            ' 0x00020000 ( OLEMISC_RECOMPOSEONRESIZE )
            Using miscKey As RegistryKey = regKey.CreateSubKey("MiscStatus")
                ' The number is stored as a string under the key's default value name.
                miscKey.SetValue("", "131457")
            End Using

            ' Retrieve the ActiveX Type Library Guid.
            Dim guidTypeLib As Guid = Marshal.GetTypeLibGuidForAssembly(aType.Assembly)

            'Place the correct ActiveX Control Library Guid into the Registry
            Using typeLibKey As RegistryKey = regKey.CreateSubKey("TypeLib")
                typeLibKey.SetValue("", guidTypeLib.ToString("B"))
            End Using

            ' Retrieve the Version from this class.
            Dim oVersion As Version = aType.Assembly.GetName().Version
            Dim sVersion As String = oVersion.Major.ToString() & "." & oVersion.Minor.ToString()

            Using versionKey As RegistryKey = regKey.CreateSubKey("Version")
                versionKey.SetValue("", sVersion)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Removes the whole CLSID subtree, including every subkey that RegisterForCOM added.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub UnregisterForCOM(ByVal aType As Type)
        ' Any exception, such as the key already being gone, is swallowed so that unregistration
        ' carries on.
        Try
            Registry.ClassesRoot.DeleteSubKeyTree("CLSID\" + aType.GUID.ToString("B"))
        Catch
        End Try
    End Sub


#End Region

#Region " Windows Form Designer generated code "

    'See GridControl.Designer.vb
#End Region

#Region " Interface Definitions "

    'See IGridControl.vb

#End Region

#Region " Constructor "
    ''' <summary>
    ''' After InitializeComponent, the layout flags combine column widths, order and visibility;
    ''' these decide what the LayoutCol text holds.
    ''' </summary>
    Public Sub New()
        ' Called before InitializeComponent so that the controls it creates are drawn with visual
        ' styles.
        Application.EnableVisualStyles()
        InitializeComponent()
        ' Set some options
        iGrid1.LayoutObject.Flags = iGLayoutFlags.ColWidths Or iGLayoutFlags.ColOrder Or iGLayoutFlags.ColVisibility
    End Sub
#End Region

#Region " Events "
    ''' <summary>
    ''' Raised with the one-based row and column, or with 0 and 0 when iGrid has no current cell.
    ''' </summary>
    Public Event CurCellChange As CurCellChangeDelegate
    ''' <summary>
    ''' The result the code holds after raising this event is written back to iGrid's event
    ''' arguments.
    ''' </summary>
    Public Event BeforeCommitEdit As BeforeCommitEditDelegate
    Public Event AfterCommitEdit As AfterCommitEditDelegate
    ''' <summary>
    ''' Forwards each character passed through iGrid's text-box filter, together with the one-based
    ''' cell position.
    ''' </summary>
    Public Event TextBoxFilterChar As TextBoxFilterCharDelegate
#End Region

#Region " Methods "
    ''' <summary>
    ''' BeginUpdate and EndUpdate pass straight through to iGrid, so callers should pair them around
    ''' batches of changes.
    ''' </summary>
    Public Sub BeginUpdate() Implements IGridControl.BeginUpdate
        iGrid1.BeginUpdate()
    End Sub
    Public Sub EndUpdate() Implements IGridControl.EndUpdate
        iGrid1.EndUpdate()
    End Sub
    ''' <summary>
    ''' The getter returns True only for RightToLeft.Yes, so any other value, such as Inherit, reads
    ''' as False.
    ''' </summary>
    Public Property RTL() As Boolean Implements IGridControl.RTL
        Get
            Return (iGrid1.RightToLeft = Windows.Forms.RightToLeft.Yes)
        End Get
        Set(ByVal value As Boolean)
            If (value) Then
                iGrid1.RightToLeft = Windows.Forms.RightToLeft.Yes
            Else
                iGrid1.RightToLeft = Windows.Forms.RightToLeft.No
            End If
        End Set
    End Property
    ''' <summary>
    ''' Builds a column pattern and appends one column. The minimum width is passed to iGrid
    ''' unchanged, including -1 when it is omitted.
    ''' </summary>
    Public Sub AddCol(ByVal sKey As String, ByVal sHeader As String, ByVal lWidth As Integer, _
                      Optional ByVal lMinWidth As Integer = -1, Optional ByVal bVisible As Boolean = True) Implements IGridControl.AddCol
        Dim oColPattern As New iGColPattern
        With oColPattern
            .Key = sKey
            .Text = sHeader
            .Width = lWidth
            .MinWidth = lMinWidth
            .Visible = bVisible
        End With
        iGrid1.Cols.Add(oColPattern)
    End Sub
    ''' <summary>
    ''' lRowBefore is one-based: 0 appends at the end, while 3 inserts at zero-based index 2, ahead
    ''' of the row that is now third.
    ''' </summary>
    Public Sub AddRow(Optional ByVal lRowBefore As Integer = 0, Optional ByVal bGroupRow As Boolean = False, _
                      Optional ByVal btLevel As Byte = 0, Optional ByVal eTreeButton As ERowTreeButton = ERowTreeButton.igRowTreeButtonAbsent) Implements IGridControl.AddRow
        Dim oRowPattern As New iGRowPattern
        With oRowPattern
            ' New rows take the grid's current default height, the value set through
            ' DefaultRowHeight.
            .Height = iGrid1.DefaultRow.Height
            ' IIf returns Object, which is converted back to iGRowType on assignment.
            .Type = IIf(bGroupRow, iGRowType.Group, iGRowType.Normal)
            .Level = btLevel
            'one TreeButton
            Dim eTBState As iGTreeButtonState = iGTreeButtonState.Absent
            ' Maps the wrapper enum onto iGrid's tree-button states. A value that matches no case
            ' leaves Absent.
            Select Case eTreeButton
                Case ERowTreeButton.igRowTreeButtonAbsent
                    eTBState = iGTreeButtonState.Absent
                Case ERowTreeButton.igRowTreeButtonHidden
                    eTBState = iGTreeButtonState.Hidden
                Case ERowTreeButton.igRowTreeButtonVisible
                    eTBState = iGTreeButtonState.Visible
            End Select
            .TreeButton = eTBState
        End With

        If (lRowBefore = 0) Then
            iGrid1.Rows.Add(oRowPattern)
        Else
            iGrid1.Rows.Insert(lRowBefore - 1, oRowPattern)
        End If

    End Sub
    ''' <summary>
    ''' ColCount and RowCount read and write iGrid's collection counts directly.
    ''' </summary>
    Public Property ColCount() As Integer Implements IGridControl.ColCount
        Get
            Return iGrid1.Cols.Count
        End Get
        Set(ByVal value As Integer)
            iGrid1.Cols.Count = value
        End Set
    End Property
    Public Property RowCount() As Integer Implements IGridControl.RowCount
        Get
            Return iGrid1.Rows.Count
        End Get
        Set(ByVal value As Integer)
            iGrid1.Rows.Count = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the one-based column of the current cell, or -1 when no cell is current; a cell at
    ''' ColIndex 4 reads as 5.
    ''' </summary>
    Public ReadOnly Property CurCol() As Integer Implements IGridControl.CurCol
        Get
            Dim oCurCell As iGCell = iGrid1.CurCell
            If (IsNothing(oCurCell)) Then Return -1
            Return oCurCell.ColIndex + 1
        End Get
    End Property
    Public ReadOnly Property CurRow() As Integer Implements IGridControl.CurRow
        Get
            Dim oCurCell As iGCell = iGrid1.CurCell
            If (IsNothing(oCurCell)) Then Return -1
            Return oCurCell.RowIndex + 1
        End Get
    End Property
    ''' <summary>
    ''' Takes one-based indices, so (1, 1) selects the top-left cell.
    ''' </summary>
    Public Sub SetCurCell(ByVal lRow As Integer, ByVal lCol As Integer) Implements IGridControl.SetCurCell
        iGrid1.SetCurCell(lRow - 1, lCol - 1)
    End Sub
    Public Property RowMode() As Boolean Implements IGridControl.RowMode
        Get
            Return iGrid1.RowMode
        End Get
        Set(ByVal value As Boolean)
            iGrid1.RowMode = value
        End Set
    End Property
    ''' <summary>
    ''' The getter reports only the horizontal line colour, while the setter applies one colour to
    ''' all four kinds of grid line.
    ''' </summary>
    Public Property GridLineColor() As Integer Implements IGridControl.GridLineColor
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(iGrid1.GridLines.Horizontal.Color)
        End Get
        Set(ByVal value As Integer)
            Dim _color As Color = ActiveXControlHelpers.GetColorFromOleColor(value)
            ' The four colour changes are grouped between BeginUpdate and EndUpdate as one update.
            iGrid1.BeginUpdate()
            iGrid1.GridLines.Horizontal.Color = _color
            iGrid1.GridLines.Vertical.Color = _color
            iGrid1.GridLines.HorizontalLastRow.Color = _color
            iGrid1.GridLines.VerticalLastCol.Color = _color
            iGrid1.EndUpdate()
        End Set
    End Property
    ''' <summary>
    ''' lSize is widened to the Single em-size of the Font constructor, which is in points by
    ''' default, so 9 gives a 9-point font.
    ''' </summary>
    Public Sub SetFont(ByVal sName As String, ByVal lSize As Integer) Implements IGridControl.SetFont
        iGrid1.Font = New Font(sName, lSize)
    End Sub
    Public Property TextEditText() As String Implements IGridControl.TextEditText
        Get
            Return iGrid1.TextBox.Text
        End Get
        Set(ByVal value As String)
            iGrid1.TextBox.Text = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the layout as text so a client can store it and assign it back later; the
    ''' constructor's flags decide what the text covers.
    ''' </summary>
    Public Property LayoutCol() As String Implements IGridControl.LayoutCol
        Get
            Return iGrid1.LayoutObject.Text
        End Get
        Set(ByVal value As String)
            iGrid1.LayoutObject.Text = value
        End Set
    End Property
    ''' <summary>
    ''' Changes the height that AddRow gives to new rows.
    ''' </summary>
    Public Property DefaultRowHeight() As Integer Implements IGridControl.DefaultRowHeight
        Get
            Return iGrid1.DefaultRow.Height
        End Get
        Set(ByVal lHeight As Integer)
            iGrid1.DefaultRow.Height = lHeight
        End Set
    End Property
#End Region

#Region " Default Properties "
    ' Default collection properties cannot be implemented in VB.net interop assembly 
    ' We therefore implement them directly inside the Property

    Public Property RowExpanded(ByVal lRow As Integer) As Boolean Implements IGridControl.RowExpanded
        Get
            ' lRow is one-based, so row 1 is iGrid row 0; the same shift applies to every row and
            ' column accessor below.
            Return iGrid1.Rows(lRow - 1).Expanded
        End Get
        Set(ByVal value As Boolean)
            iGrid1.Rows(lRow - 1).Expanded = value
        End Set
    End Property

    Public Property RowHeight(ByVal lRow As Integer) As Integer Implements IGridControl.RowHeight
        Get
            Return iGrid1.Rows(lRow - 1).Height
        End Get
        Set(ByVal lHeight As Integer)
            iGrid1.Rows(lRow - 1).Height = lHeight
        End Set
    End Property

    Public Property RowLevel(ByVal lRow As Integer) As Integer Implements IGridControl.RowLevel
        Get
            Return iGrid1.Rows(lRow - 1).Level
        End Get
        Set(ByVal lLevel As Integer)
            iGrid1.Rows(lRow - 1).Level = lLevel
        End Set
    End Property

    Public Property RowVisible(ByVal lRow As Integer) As Boolean Implements IGridControl.RowVisible
        Get
            Return iGrid1.Rows(lRow - 1).Visible
        End Get
        Set(ByVal bVisible As Boolean)
            iGrid1.Rows(lRow - 1).Visible = bVisible
        End Set
    End Property

    ''' <summary>
    ''' CollapseAllRows and ExpandAllRows act on every row through iGrid's row collection.
    ''' </summary>
    Public Sub CollapseAllRows() Implements IGridControl.CollapseAllRows
        iGrid1.Rows.CollapseAll()
    End Sub

    Public Sub ExpandAllRows() Implements IGridControl.ExpandAllRows
        iGrid1.Rows.ExpandAll()
    End Sub

    Public Property ColHeaderText(ByVal lCol As Integer) As String
        Get
            Return iGrid1.Cols(lCol - 1).Text
        End Get
        Set(ByVal sHeader As String)
            iGrid1.Cols(lCol - 1).Text = sHeader
        End Set
    End Property

    Public Property ColKey(ByVal lCol As Integer) As String Implements IGridControl.ColKey
        Get
            Return iGrid1.Cols(lCol - 1).Key
        End Get
        Set(ByVal sKey As String)
            iGrid1.Cols(lCol - 1).Key = sKey
        End Set
    End Property

    Public Property ColVisible(ByVal lCol As Integer) As Boolean Implements IGridControl.ColVisible
        Get
            Return iGrid1.Cols(lCol - 1).Visible
        End Get
        Set(ByVal bVisible As Boolean)
            iGrid1.Cols(lCol - 1).Visible = bVisible
        End Set
    End Property

    Public Property ColWidth(ByVal lCol As Integer) As Integer Implements IGridControl.ColWidth
        Get
            Return iGrid1.Cols(lCol - 1).Width
        End Get
        Set(ByVal lWidth As Integer)
            iGrid1.Cols(lCol - 1).Width = lWidth
        End Set
    End Property

    ''' <summary>
    ''' Edits the style object the column already holds instead of replacing it, so its other
    ''' settings stay. An empty or Nothing key removes the drop-down and makes the type plain.
    ''' </summary>
    Public WriteOnly Property ColDefaultCellCtrlKey(ByVal lCol As Integer) As String Implements IGridControl.ColDefaultCellCtrlKey
        Set(ByVal sComboKey As String)
            SetCellStyleComboList(iGrid1.Cols(lCol - 1).CellStyle, sComboKey)
        End Set
    End Property

    Public WriteOnly Property ColDefaultCellCheckBox(ByVal lCol As Integer) As Boolean Implements IGridControl.ColDefaultCellCheckBox
        Set(ByVal bCheckBox As Boolean)
            With iGrid1.Cols(lCol - 1)
                ' DefaultCellValue is a property passed ByRef, which VB writes back after the
                ' call, so switching the check box on sets the column default to False.
                SetCellStyleCheckBox(.CellStyle, .DefaultCellValue, bCheckBox)
            End With
        End Set
    End Property
    ''' <summary>
    ''' Looks the column up by key and converts its index to one-based.
    ''' </summary>
    Public ReadOnly Property ColIndex(ByVal sKey As String) As Integer Implements IGridControl.ColIndex
        Get
            Return iGrid1.Cols(sKey).Index + 1
        End Get
    End Property

    ''' <summary>
    ''' Order is the display position, kept apart from the index, so setting ColPos(2) to 1 shows
    ''' column 2 first.
    ''' </summary>
    Public Property ColPos(ByVal lCol As Integer) As Integer Implements IGridControl.ColPos
        Get
            Return iGrid1.Cols(lCol - 1).Order + 1
        End Get
        Set(ByVal lActualPos As Integer)
            iGrid1.Cols(lCol - 1).Order = lActualPos - 1
        End Set
    End Property
#End Region


#Region " 2D Default Properties "
    ' Default collection properties cannot be implemented in VB.net interop assembly 
    ' We therefore implement them directly inside the Property's

    Public Property CellValueAsString(ByVal lRow As Integer, ByVal lCol As Integer) As String Implements IGridControl.CellValueAsString
        Get
            ' Value is an Object that VB converts on return, so a cell holding Nothing reads as
            ' Nothing here, as 0 through CellValueAsLong and as False through CellValueAsBoolean.
            Return iGrid1.Cells(lRow - 1, lCol - 1).Value
        End Get
        Set(ByVal value As String)
            iGrid1.Cells(lRow - 1, lCol - 1).Value = value
        End Set
    End Property

    Public Property CellValueAsLong(ByVal lRow As Integer, ByVal lCol As Integer) As Integer Implements IGridControl.CellValueAsLong
        Get
            ' A value that cannot convert to Integer, such as non-numeric text, raises
            ' InvalidCastException.
            Return iGrid1.Cells(lRow - 1, lCol - 1).Value
        End Get
        Set(ByVal lValue As Integer)
            iGrid1.Cells(lRow - 1, lCol - 1).Value = lValue
        End Set
    End Property

    Public Property CellValueAsDate(ByVal lRow As Integer, ByVal lCol As Integer) As Date Implements IGridControl.CellValueAsDate
        Get
            Return iGrid1.Cells(lRow - 1, lCol - 1).Value
        End Get
        Set(ByVal dValue As Date)
            iGrid1.Cells(lRow - 1, lCol - 1).Value = dValue
        End Set
    End Property

    Public Property CellValueAsBoolean(ByVal lRow As Integer, ByVal lCol As Integer) As Boolean Implements IGridControl.CellValueAsBoolean
        Get
            Return iGrid1.Cells(lRow - 1, lCol - 1).Value
        End Get
        Set(ByVal bValue As Boolean)
            iGrid1.Cells(lRow - 1, lCol - 1).Value = bValue
        End Set
    End Property

    Public Property CellBackColor(ByVal lRow As Integer, ByVal lCol As Integer) As Integer Implements IGridControl.CellBackColor
        Get
            ' Colours cross COM as OLE colour integers, and ActiveXControlHelpers converts them in
            ' both directions.
            Return ActiveXControlHelpers.GetOleColorFromColor(iGrid1.Cells(lRow - 1, lCol - 1).BackColor)
        End Get
        Set(ByVal color As Integer)
            iGrid1.Cells(lRow - 1, lCol - 1).BackColor = ActiveXControlHelpers.GetColorFromOleColor(color)
        End Set
    End Property

    Public Property CellForeColor(ByVal lRow As Integer, ByVal lCol As Integer) As Integer Implements IGridControl.CellForeColor
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(iGrid1.Cells(lRow - 1, lCol - 1).ForeColor)
        End Get
        Set(ByVal color As Integer)
            iGrid1.Cells(lRow - 1, lCol - 1).ForeColor = ActiveXControlHelpers.GetColorFromOleColor(color)
        End Set
    End Property

    Public Sub SetCellFont(ByVal lRow As Integer, ByVal lCol As Integer, ByVal sName As String, ByVal lSize As Integer, ByVal bBold As Boolean, ByVal bItalic As Boolean, ByVal bStrikeThrough As Boolean, ByVal bUnderline As Boolean) Implements IGridControl.SetCellFont
        ' Flags start at Regular, and each True argument ORs in one style, so bold plus underline
        ' gives Bold Or Underline.
        Dim _fontstyle As FontStyle = FontStyle.Regular
        If (bBold) Then _fontstyle = _fontstyle Or FontStyle.Bold
        If (bItalic) Then _fontstyle = _fontstyle Or FontStyle.Italic
        If (bStrikeThrough) Then _fontstyle = _fontstyle Or FontStyle.Strikeout
        If (bUnderline) Then _fontstyle = _fontstyle Or FontStyle.Underline
        iGrid1.Cells(lRow - 1, lCol - 1).Font = New Font(sName, lSize, _fontstyle)
    End Sub

    Public Property CellCheckBox(ByVal lRow As Integer, ByVal lCol As Integer) As Boolean Implements IGridControl.CellCheckBox
        Get
            Return (iGrid1.Cells(lRow - 1, lCol - 1).Type = iGCellType.CheckBox)
        End Get
        Set(ByVal bCheckBox As Boolean)
            ' A fresh style is built on every set, so it replaces any style the cell had before,
            ' including a drop-down set by CellCtrlKey.
            Dim _oCellStyle As iGCellStyle = New iGCellStyle()
            With iGrid1.Cells(lRow - 1, lCol - 1)
                ' .Value is passed ByRef and written back, so switching the check box on stores
                ' False in the cell, while switching it off leaves the value as it is.
                SetCellStyleCheckBox(_oCellStyle, .Value, bCheckBox)
                .Style = _oCellStyle
            End With
        End Set
    End Property

    Public Property CellCheckState(ByVal lRow As Integer, ByVal lCol As Integer) As Boolean Implements IGridControl.CellCheckState
        Get
            ' CBool converts the stored value, so a cell holding Nothing reads as False.
            Return CBool(iGrid1.Cells(lRow - 1, lCol - 1).Value)
        End Get
        Set(ByVal value As Boolean)
            iGrid1.Cells(lRow - 1, lCol - 1).Value = value
        End Set
    End Property

    Public ReadOnly Property CellText(ByVal lRow As Integer, ByVal lCol As Integer) As String Implements IGridControl.CellText
        Get
            ' Reads the cell's Text, not its Value as CellValueAsString does.
            Return iGrid1.Cells(lRow - 1, lCol - 1).Text
        End Get
    End Property

    Public WriteOnly Property CellCtrlKey(ByVal lRow As Integer, ByVal lCol As Integer) As String Implements IGridControl.CellCtrlKey
        Set(ByVal sComboKey As String)
            With iGrid1.Cells(lRow - 1, lCol - 1)
                ' A new style replaces the cell's style, so a check-box style set earlier through
                ' CellCheckBox is dropped.
                Dim _oCellStyle As iGCellStyle = New iGCellStyle()
                SetCellStyleComboList(_oCellStyle, sComboKey)
                .Style = _oCellStyle
            End With
        End Set
    End Property

#End Region

#Region " COMBOS EXTENSION "
    ''' <summary>
    ''' Drop-down lists keyed by the client's string. Every combo member looks keys up with the
    ''' indexer, so an unknown key raises KeyNotFoundException.
    ''' </summary>
    Private fDictionaryCombos As Dictionary(Of String, iGDropDownList) = New Dictionary(Of String, iGDropDownList)
    Public Sub CombosAdd(ByVal sKey As String) Implements IGridControl.CombosAdd
        ' Dictionary.Add raises ArgumentException when the key already exists.
        fDictionaryCombos.Add(sKey, New iGDropDownList())
    End Sub
    Public Sub ComboAddItem(ByVal sComboKey As String, ByVal sItemText As String, Optional ByVal sItemValue As String = Nothing) Implements IGridControl.ComboAddItem
        ' An omitted or empty value falls back to the item text, so an item added as "Red" stores
        ' "Red" as both text and value.
        If (String.IsNullOrEmpty(sItemValue)) Then sItemValue = sItemText
        Dim oCombo As iGDropDownList = fDictionaryCombos(sComboKey)
        oCombo.Items.Add(sItemValue, sItemText)
    End Sub
    Public Sub ComboClear(ByVal sComboKey As String) Implements IGridControl.ComboClear
        Dim oCombo As iGDropDownList = fDictionaryCombos(sComboKey)
        oCombo.Items.Clear()
    End Sub
    ''' <summary>
    ''' A linear scan that returns the zero-based position of the first item whose Value equals
    ''' sItemValue, or -1 when none matches; unlike grid indices, it is not shifted to one-based.
    ''' </summary>
    Public Function ComboValueIndex(ByVal sComboKey As String, ByVal sItemValue As String) As Integer Implements IGridControl.ComboValueIndex
        Dim oItems As iGDropDownList.iGDropDownListItemCollection = fDictionaryCombos(sComboKey).Items
        Dim i As Integer = 0
        For i = 0 To oItems.Count - 1
            If (oItems(i).Value = sItemValue) Then Return i
        Next
        Return -1
    End Function
    ''' <summary>
    ''' ComboAutoWidth and ComboMaxHeightInItems read and write the list's AutoWidth and
    ''' MaxVisibleRowCount.
    ''' </summary>
    Public Property ComboAutoWidth(ByVal sComboKey As String) As Boolean Implements IGridControl.ComboAutoWidth
        Get
            Return fDictionaryCombos(sComboKey).AutoWidth
        End Get
        Set(ByVal bAutoWidth As Boolean)
            fDictionaryCombos(sComboKey).AutoWidth = bAutoWidth
        End Set
    End Property

    Public Property ComboMaxHeightInItems(ByVal sComboKey As String) As Integer Implements IGridControl.ComboMaxHeightInItems
        Get
            Return fDictionaryCombos(sComboKey).MaxVisibleRowCount
        End Get
        Set(ByVal lMaxRows As Integer)
            fDictionaryCombos(sComboKey).MaxVisibleRowCount = lMaxRows
        End Set
    End Property

#End Region

#Region " iGrid Events "
    ''' <summary>
    ''' Converts to one-based indices. Here no current cell is reported as (0, 0), while CurRow and
    ''' CurCol return -1.
    ''' </summary>
    Private Sub iGrid1_CurCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles iGrid1.CurCellChanged
        If (IsNothing(iGrid1.CurCell)) Then
            RaiseEvent CurCellChange(0, 0)
        Else
            RaiseEvent CurCellChange(iGrid1.CurCell.RowIndex + 1, iGrid1.CurCell.ColIndex + 1)
        End If
    End Sub
    ''' <summary>
    ''' Converts iGrid's edit result to the wrapper enum, raises the event, then maps the held
    ''' result back onto e.Result.
    ''' </summary>
    Private Sub iGrid1_BeforeCommitEdit(ByVal sender As Object, ByVal e As iGBeforeCommitEditEventArgs) Handles iGrid1.BeforeCommitEdit
        ' TextBox typed or ComboList item selected ?
        Dim oEditResults As EEditResults
        Select Case e.Result
            'Override the acceptance of the edits in the active cells' editor
            Case iGEditResult.Cancel
                oEditResults = EEditResults.igEditResCancel
            Case iGEditResult.Commit
                oEditResults = EEditResults.igEditResCommit
            Case iGEditResult.Proceed
                oEditResults = EEditResults.igEditResProceed
        End Select
        ' When a drop-down item was picked, its Text is passed in place of e.NewText; NewValue is
        ' passed either way.
        If (IsNothing(e.NewDropDownControlItem)) Then
            RaiseEvent BeforeCommitEdit(e.RowIndex + 1, e.ColIndex + 1, oEditResults, e.NewText, e.NewValue)
        Else
            RaiseEvent BeforeCommitEdit(e.RowIndex + 1, e.ColIndex + 1, oEditResults, e.NewDropDownControlItem.Text, e.NewValue)
        End If
        ' Writes the held result back so iGrid acts on it.
        Select Case oEditResults
            Case EEditResults.igEditResCancel
                e.Result = iGEditResult.Cancel
            Case EEditResults.igEditResCommit
                e.Result = iGEditResult.Commit
            Case EEditResults.igEditResProceed
                e.Result = iGEditResult.Proceed
        End Select

    End Sub
    ''' <summary>
    ''' AfterCommitEdit and TextBoxFilterChar forward iGrid's events with indices shifted to
    ''' one-based.
    ''' </summary>
    Private Sub iGrid1_AfterCommitEdit(ByVal sender As Object, ByVal e As iGAfterCommitEditEventArgs) Handles iGrid1.AfterCommitEdit
        RaiseEvent AfterCommitEdit(e.RowIndex + 1, e.ColIndex + 1)
    End Sub

    Private Sub iGrid1_TextBoxFilterChar(ByVal sender As Object, ByVal e As iGTextBoxFilterCharEventArgs) Handles iGrid1.TextBoxFilterChar
        RaiseEvent TextBoxFilterChar(e.RowIndex + 1, e.ColIndex + 1, e.Char)
    End Sub
#End Region

#Region " Helper Functions "
    ''' <summary>
    ''' Shared by the cell and column control-key setters. A null or empty key clears the drop-down
    ''' and sets plain type flags.
    ''' </summary>
    Private Sub SetCellStyleComboList(ByVal oCellStyle As iGCellStyle, ByVal sComboKey As String)
        With oCellStyle
            If (Not String.IsNullOrEmpty(sComboKey)) Then
                .DropDownControl = fDictionaryCombos(sComboKey)
                .TypeFlags = iGCellTypeFlags.DropDownList
            Else
                .DropDownControl = Nothing
                .TypeFlags = iGCellTypeFlags.Plain
            End If
        End With
    End Sub
    ''' <summary>
    ''' oCellValue is ByRef, and callers pass a property that VB writes back once the call returns.
    ''' </summary>
    Private Sub SetCellStyleCheckBox(ByVal oCellStyle As iGCellStyle, ByRef oCellValue As Object, ByVal bCheckBox As Boolean)
        If (bCheckBox) Then
            With oCellStyle
                .Type = iGCellType.CheckBox
                .ImageAlign = iGContentAlignment.MiddleCenter
            End With
            oCellValue = False
        Else
            With oCellStyle
                .Type = iGCellType.Text
                .ImageAlign = iGContentAlignment.NotSet
            End With
        End If
    End Sub
#End Region


End Class
