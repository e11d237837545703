' Numbers the barcode symbologies from 1, with All at 0, including the variant subsets of Code128,
' Code39 and Code93.
Imports System

Public Enum BarcodeTypes
    All = 0
    Codabar = 1
    Code128 = 2
    Code128A = 3
    Code128B = 4
    Code128C = 5
    Code39 = 6
    Code39Extended = 7
    Code93 = 8
    Code93Extended = 9
    EAN_13 = 10
    Interleaved2of5 = 11
    Standard2of5 = 12
    UPC_A = 13
End Enum
