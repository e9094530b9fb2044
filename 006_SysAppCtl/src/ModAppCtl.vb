''' <summary>
''' Definitions shared by the input controls and the grid columns.
''' </summary>
Public Module ModAppCtl
    ''' <summary>
    ''' Kind of input a text box accepts. General takes any text; Number and Currency take a signed
    ''' decimal shown with Decimals places; Int takes digits only. The other names are the ones the
    ''' screens' designers use for the same kinds.
    ''' </summary>
    Public Enum TextFormatEnum
        General = 0
        Number = 1
        Currency = 2
        Int = 3
        ' Text without a filter.
        Normal = General
        None = General
        AllCharacter = General
        Text = General
        [Char] = General
        AllText = General
        ' Digits only.
        Numeric = Int
        PositiveIntegerTextFormat = Int
    End Enum
End Module
