Partial Public NotInheritable Class Page

#Region " MergeElement "


    ' <summary>
    ' A character element that is part of a parent character element.
    ' </summary>
    Partial Public Class MergeElement

        ' <summary>
        ' An index or ID for a sub-element.
        ' </summary>
        Public ID As Integer

        ' <summary>
        ' Reference to the master element.
        ' </summary>
        Public Element As ElementX

        ' <summary>
        ' Reference to the identified sub-character element.
        ' </summary>
        Public MergedElement As ElementX

        ' <summary>
        ' List of sub-character elements.
        ' </summary>
        Public ElementList As ArrayList

        ' <summary>
        ' Status of sub-character element.
        ' </summary>
        Public Status As Element_Status

    End Class

#End Region

End Class
