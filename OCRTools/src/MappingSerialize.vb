Imports System
Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Public NotInheritable Class MappingSerialize

    ''' <summary>
    ''' Holds the mapping built by the latest ReadFromFile call; each read replaces it.
    ''' </summary>
    Private mMapping As Mapping

#Region " XML Serialization/De-serialization "

    Public Sub SaveToFile(ByVal pMapping As Mapping, ByVal pFileName As String)

        Try

            ' Sorts by CodeValue through MapItem's CompareTo before renumbering, so output indexes
            ' follow code order.
            pMapping.MapList.Sort()

            ' Default the output for each item
            Dim iMapItem As MapItem
            Dim i As Integer = 0
            ' MapItems returns the list's own item objects, so these writes change the mapping in
            ' place. Codes 66 then 65 end with 65 at TargetOutput 0 and 66 at 1.
            For Each iMapItem In pMapping.MapItems
                iMapItem.TargetOutput = i
                i += 1
            Next

            ' Binary serialization
            If pFileName.ToUpper.EndsWith(".OCR") Then
                Using iStream As Stream = New FileStream(pFileName, FileMode.Create)
                    Dim iFormatter As IFormatter = New BinaryFormatter()
                    iFormatter.Serialize(iStream, pMapping)
                End Using
            Else
                Throw New Exception("Not supported file type")
            End If

        Catch
            ' Every failure, including the unsupported-extension error above, is replaced by this
            ' one message, so the original cause is not passed on.
            Throw New Exception("Invalid/corrupt Mapping file or no file selected.")
        End Try

    End Sub

    ''' <summary>
    ''' Reads any file name regardless of extension, while the binder limits which types the stream
    ''' may create.
    ''' </summary>
    Public Function ReadFromFile(ByVal pFileName As String) As Mapping

        mMapping = New Mapping()

        Try

            Using iStream As Stream = New FileStream(pFileName, FileMode.Open)
                Dim iFormatter As IFormatter = New BinaryFormatter()
                iFormatter.Binder = New MappingBinder()
                mMapping = CType(iFormatter.Deserialize(iStream), Mapping)
            End Using

            Return mMapping

        Catch
            Throw New Exception("Invalid/corrupt Mapping file or no file selected.")
        End Try

    End Function

    ''' <summary>
    ''' Names not ending in .OCR return an empty Mapping instead of throwing. For .OCR files only
    ''' the filtered items are copied, so the file's Description, LanguageType, CaseType and
    ''' CodePage stay at their defaults.
    ''' </summary>
    Public Function ReadFromFile(ByVal pFileName As String, ByVal pCaseType As Integer) As Mapping

        mMapping = New Mapping()

        Try

            ' Only open OCR style configuration files
            If pFileName.ToUpper.EndsWith(".OCR") Then
                Dim iLocalMapping As Mapping
                Using iStream As Stream = New FileStream(pFileName, FileMode.Open)
                    Dim iFormatter As IFormatter = New BinaryFormatter()
                    iFormatter.Binder = New MappingBinder()
                    iLocalMapping = CType(iFormatter.Deserialize(iStream), Mapping)
                End Using

                Dim iMapItem As MapItem

                Dim i As Integer
                Dim iTotal As Integer = iLocalMapping.MapList.Count
                Dim iCounter As Integer = 0

                For i = 0 To iTotal - 1

                    iMapItem = CType(iLocalMapping.MapList.Item(i), MapItem)

                    ' Keeps items whose NetworkType equals pCaseType, or every item for
                    ' CombineAll, and renumbers the kept IDs from 0. Types 1, 2, 1 with pCaseType
                    ' 1 give two items with IDs 0 and 1.
                    If Convert.ToInt32(iMapItem.NetworkType) = pCaseType OrElse pCaseType = OCRNetworkType.CombineAll Then
                        iMapItem.ID = iCounter
                        mMapping.MapList.Add(iMapItem)
                        iCounter += 1
                    End If
                Next i

            End If

            Return mMapping

        Catch
            Throw New Exception("Invalid/corrupt Mapping file or no file selected.")
        End Try

    End Function

#End Region

    ' Only lets the types of a saved mapping be read back from a file
    Private NotInheritable Class MappingBinder
        Inherits SerializationBinder

        ' Compares the full type name only and ignores the assembly name. Any other type throws
        ' SerializationException, which ReadFromFile reports as an invalid mapping file.
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' The list names the mapping, its items, the ArrayList with its Object() array, and
            ' the two enum types used by the fields.
            Dim iAllowed As Type() = {GetType(Mapping), GetType(MapItem), GetType(ArrayList), _
                                      GetType(LanguageType), GetType(CaseType), GetType(Object())}
            For Each iType As Type In iAllowed
                If iType.FullName = typeName Then Return iType
            Next
            Throw New SerializationException("Unexpected type in mapping file: " & typeName)
        End Function
    End Class

End Class
