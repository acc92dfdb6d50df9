Imports System.Runtime.InteropServices

''' <summary>
''' A fixed Guid and explicit Integer values keep this enum's COM identity and numbers stable.
''' </summary>
<Guid("34857218-BAB8-41AD-9B45-0F21782245FF")>
Public Enum EEditResults As Integer
    igEditResCancel = 0
    igEditResCommit = 1
    igEditResProceed = 2
End Enum

''' <summary>
''' Same COM pattern as the enum above.
''' </summary>
<Guid("C329D1A0-53B2-4C46-A210-C37D4D97FAF7")>
Public Enum ERowTreeButton As Integer
    igRowTreeButtonAbsent = 0
    igRowTreeButtonHidden = 1
    igRowTreeButtonVisible = 2
End Enum
