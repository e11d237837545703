Namespace Constants

    ''' <summary>
    ''' Messages of the Page layout steps. The ERROR_PAGE_* texts go in front of the inner message.
    ''' </summary>
    Public Module PageConstants

        Public Const MESSAGE_TIME As String = "HH:mm:ss.fff"

        Public Const ERROR_PAGE_SECTION As String = "Page sections: "
        Public Const ERROR_PAGE_ROW As String = "Page rows: "
        Public Const ERROR_PAGE_ROWCLEAN As String = "Page row clean: "
        Public Const ERROR_PAGE_ROWSORT As String = "Page row sort: "
        Public Const ERROR_PAGE_WORD As String = "Page words: "
        Public Const ERROR_PAGE_WORDSIZE As String = "Page word size: "
        Public Const ERROR_PAGE_COLUMNS_FINDLINES As String = "Page columns, lines: "
        Public Const ERROR_PAGE_COLUMNS_FILTER01 As String = "Page columns, first filter: "
        Public Const ERROR_PAGE_COLUMNS_FILTER02 As String = "Page columns, second filter: "
        Public Const ERROR_PAGE_COLUMNS_TOP As String = "Page columns, top: "
        Public Const ERROR_PAGE_COLUMNS_BOTTOM As String = "Page columns, bottom: "

    End Module

    ''' <summary>
    ''' Debug log lines written by Page.logEvent.
    ''' </summary>
    Public NotInheritable Class MessageType
        Public Const SECTION_CALCULATION_START As String = "Section calculation start"
        Public Const SECTION_CALCULATION_COMPLETE As String = "Section calculation complete"
        Public Const ROW_CALCULATION_START As String = "Row calculation start"
        Public Const ROW_CALCULATION_COMPLETE As String = "Row calculation complete"
        Public Const WORD_CALCULATION_START As String = "Word calculation start"
        Public Const WORD_CALCULATION_COMPLETE As String = "Word calculation complete"
        Public Const COLUMN_CALCULATION_START As String = "Column calculation start"
        Public Const COLUMN_CALCULATION_COMPLETE As String = "Column calculation complete"
    End Class

End Namespace
