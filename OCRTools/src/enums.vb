''' <summary>
''' Option sets for the OCR code: character case classes, glyph rule and diacritic kinds, process
''' mode, language, error correction, result display, row or column format, and zone levels. All
''' values are explicit from zero, except ZoneType, which numbers Page through Column implicitly
''' from zero.
''' </summary>
Public Enum CaseType
    UpperCase = 0
    LowerCase = 1
    Numeric = 2
    SpecialCharacters = 3
    AllCharacters = 4
End Enum

Public Enum RuleType
    None = 0
    Backslash = 1
    ForwardSlash = 2
    [Double_Angle_Quotes] = 3
    Flange_TopMiddle = 4
    Flange_BottomRight = 5
    Flange_TopLeft = 6
    LowerCase_a = 7
End Enum

Public Enum DotType
    None = 0
    Dot = 1
    Circumflex = 2
    Grave = 3
    Acute = 4
    Diaeresis = 5
    Tilde = 6
    Ring = 7
End Enum

Public Enum ProcessType
    Process = 0
    Analyze = 1
End Enum

Public Enum LanguageType
    English = 0
    Spanish = 1
    Italian = 2
    French = 3
    German = 4
    Swedish = 5
End Enum

Public Enum ErrorCorrectionTypes
    None = 0
    IterateBrightness = 1
End Enum

Public Enum ResultDisplayTypes
    Display = 0
    Hide = 1
End Enum

Public Enum FormatType
    RowFormat = 0
    ColumnFormat = 1
End Enum

Public Enum ZoneType
Page
Section
Row
Word
Column
End Enum
