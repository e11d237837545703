''' <summary>
''' CombineAll keeps every map item when MappingSerialize reads a character set; it has the value of
''' CaseType.AllCharacters, the case type of the complete character-set network.
''' </summary>
Public Enum OCRNetworkType
    CombineAll = CaseType.AllCharacters
End Enum
