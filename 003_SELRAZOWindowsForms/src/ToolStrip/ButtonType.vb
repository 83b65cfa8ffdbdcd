' Two button kinds, Normal and Check, in the ToolStrip namespace.
Imports System

Namespace ToolStrip
Public Enum ButtonType
    Normal
    [Check]
End Enum
End Namespace
