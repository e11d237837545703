' Holds the single row list that PageListPrintOrderRow gathers from every section.
Partial Public NotInheritable Class Page


#Region " PageRow "


    Public Class PageRow

        Public RowList As ArrayList

    End Class

#End Region

End Class
