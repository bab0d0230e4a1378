''' <summary>
''' What a WPFTextBox lets the user type or paste.
''' </summary>
Public Enum MyTextBoxMode
    Normal
    OnlyDigits
    DigitsWithDecimal
End Enum
