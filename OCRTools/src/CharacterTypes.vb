' Classifies each decoded barcode symbol by its role, such as start, stop, checksum or data, with
' UndefinedCharacter as zero.
Imports System

Public Enum CharacterTypes
    UndefinedCharacter = 0
    StartCharacter = 1
    StopCharacter = 2
    CheckSumCharacter = 3
    DataCharacter = 4
    InvalidCharacter = 5
    TerminatingCharacter = 6
    FunctionCharacter = 7
    StartStopCharacter = 8
    SentinalCharacter = 9
    SecondCharacter = 10
    ParityCharacter = 11
End Enum
