Option Strict On
Option Explicit On

Partial Public NotInheritable Class Page

    ''' <summary>
    ''' Starts with empty section, element and row lists and an empty hash table. Segment fills
    ''' ElementList and HashList before the Calculate steps run.
    ''' </summary>
    Public Sub New()
        mSectionList = New ArrayList
        mElementList = New ArrayList
        mPageList = New PageRow
        mPageList.RowList = New ArrayList
        mHashTable = New Collections.Hashtable
    End Sub

    Partial Public Class Section
        ''' <summary>
        ''' -1 makes a scratch section that is not numbered.
        ''' </summary>
        Public Sub New(ByVal pSectionNumber As Integer)
            SectionNumber = pSectionNumber
            RowList = New ArrayList
            ElementList = New ArrayList
        End Sub
    End Class

    Partial Public Class SectionRow
        Public Sub New(ByVal pRowNumber As Integer)
            RowNumber = pRowNumber
            RowValue = ""
            ElementList = New ArrayList
            WordList = New ArrayList
        End Sub
    End Class

    Partial Public Class Word
        ''' <summary>
        ''' The forward slash and the half-height zone get negative scores, which rejects the
        ''' candidate they are written to.
        ''' </summary>
        Public Sub New(ByVal pWordNumber As Integer)
            WordNumber = pWordNumber
            WordValue = ""
            ElementList = New ArrayList
            ProcessList = New ArrayList
            MergedList = New ArrayList
            E_FORWARD_SLASH_VALUE = AscW("/"c)
            ERROR_FORWARD_SLASH = -1
            ERROR_HALFHEIGHT_ZONE = -1
        End Sub
    End Class

    Partial Public Class MergeElement
        ''' <summary>
        ''' The master element and the merged element start as the same element.
        ''' </summary>
        Public Sub New(ByVal pElement As ElementX)
            Element = pElement
            MergedElement = pElement
            ElementList = New ArrayList
        End Sub
    End Class

    Partial Public Class ElementSort
        Public Sub New(ByVal pSortType As Integer)
            SortType = pSortType
        End Sub
    End Class

    Partial Public Class SectionSort
        Public Sub New(ByVal pSortType As Integer)
            SortType = pSortType
        End Sub
    End Class

    Partial Public Class SectionRowSort
        Public Sub New(ByVal pSortType As Integer)
            SortType = pSortType
        End Sub
    End Class

    Partial Public Class WordSort
        Public Sub New(ByVal pSortType As Integer)
            SortType = pSortType
        End Sub
    End Class

End Class
