' Status results for barcode decoding: No_Error is zero, and each other value names one failure,
' such as a bad checksum.
Imports System

Public Enum StatusCodeTypes
    No_Error = 0
    Invalid_Barcode = 1
    Unable_To_Translate = 2
    System_Error = 3
    Undefined_Barcode = 4
    Invalid_CheckSum_Value = 5
    Results_Less_Than_Three_Characters = 6
    Invalid_Start_Stop_Characters = 7
    Invalid_Start_Character = 8
    Invalid_Stop_Character = 9
    Invalid_Data_Character = 10
End Enum
