''' <summary>
''' Column titles, alignments and messages of the DBG list views, and the timing labels of the
''' OCR runs. The DBG_ID* names are the columns of the Segment bar data views.
''' </summary>
Friend Module DebugText

    Friend Const DefaultFontName As String = "Microsoft Sans Serif"
    Friend Const DefaultFontNameMapping As String = "Arial Unicode MS"

    Friend Const DBG_LEFT As String = "Left"
    Friend Const DBG_RIGHT As String = "Right"
    Friend Const DBG_CENTER As String = "Center"

    Friend Const DBG_N_A As String = "N/A"
    Friend Const DBG_HEIGHT As String = "Height"
    Friend Const DBG_WIDTH As String = "Width"
    Friend Const DBG_DESCRIPTION As String = "Description"
    Friend Const DBG_BARCODE_TYPE As String = "Type"
    Friend Const DBG_BARCODE_VALUE As String = "Value"
    Friend Const DBG_ORIENTATION As String = "Orientation"
    Friend Const DBG_BAR_LENG As String = "Length"
    Friend Const DBG_BAR_WIDTH As String = "Width"
    Friend Const DBG_STATUS_CODE As String = "Status Code"
    Friend Const DBG_STATUS As String = "Status"
    Friend Const DBG_PREFIX As String = "Prefix"
    Friend Const DBG_HASH_TABLE_INDEX As String = "Hash"
    Friend Const DBG_TARGET_OUTPUT As String = "Output"
    Friend Const DBG_IMAGE_CODE As String = "Code"
    Friend Const DBG_IMAGE_CHAR As String = "Char"

    Friend Const DBG_ID As String = "ID"
    Friend Const DBG_ID_BARCODE_ID As String = "BarcodeID"
    Friend Const DBG_ID_SEQUENCE As String = "Sequence"
    Friend Const DBG_ID_ORIENTATION As String = "Orientation"
    Friend Const DBG_ID_ROW_NUMBER As String = "RowNumber"
    Friend Const DBG_ID_COL_NUMBER As String = "ColNumber"
    Friend Const DBG_ID_HEIGHT As String = "Height"
    Friend Const DBG_ID_WIDTH As String = "Width"
    Friend Const DBG_ID_PREFIX As String = "Prefix"
    Friend Const DBG_ID_X1 As String = "X1"
    Friend Const DBG_ID_Y1 As String = "Y1"
    Friend Const DBG_ID_X2 As String = "X2"
    Friend Const DBG_ID_Y2 As String = "Y2"
    Friend Const DBG_ID_HASH_TABLE_INDEX As String = "HashTableIndex"

    Friend Const DBG_ERROR_WHILE_SET_LISTVIEW_DATA_OCR_ZONES As String = "Error while listing the OCR zones: "
    Friend Const DBG_ERROR_WHILE_SET_LISTVIEW_DATA_OCR_RESULTS As String = "Error while listing the OCR results: "
    Friend Const DBG_LOAD_OCR_LIST_VIEW_3 As String = "Error while listing the OCR scores: "

    Friend Const LABEL_01 As String = "Text run started"
    Friend Const LABEL_10 As String = "Layout done"
    Friend Const LABEL_11 As String = "Text run done"
    Friend Const LABEL_50 As String = "Barcode run started"

End Module
