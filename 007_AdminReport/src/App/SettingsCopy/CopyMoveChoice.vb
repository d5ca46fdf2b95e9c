' Holds the answer from the copy-or-move confirmation. Cancel is zero, the default.
Namespace App.SettingsCopy
    Public Enum CopyMoveChoice As Integer
        Cancel = 0
        Copy = 1
        Move = 2
    End Enum
End Namespace
