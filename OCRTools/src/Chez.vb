Imports System.Management

Public NotInheritable Class Chez

    Private mRegistered As Boolean
    Private mActivated As Boolean
    Private [AS] As New AutoScaleImage()

    Public Sub New()
        Throw New Exception("")
    End Sub

    Public Function GetComputerID() As String
        Try

            Dim result As String = ""
            Dim uID As String = GetHDDSerialNumber()
            Dim mID As String = GetMachineName()

            If uID.Trim.Length = 0 AndAlso mID.Trim.Length = 0 Then Throw New Exception("")

            result = EncryptString(uID & mID)

            Return result

        Catch
            Return ""
        End Try
    End Function

    Private Function EncryptString(ByVal _string As String) As String

        Try

            Dim result As String = [AS].Encrypt(_string).ToUpper.Trim

            Dim maxV As Integer = 90900000

            Dim c As Integer = GetRegistrationNumber(_string)

            Dim i As Integer = c
            Dim m As Integer = 1

            While (i < maxV)

                If i + c * m > maxV Then
                    Exit While
                End If

                i += c * m

                m += 1

            End While

            Return i.ToString()
        Catch
            Return ""
        End Try

    End Function

    Private Function GetHDDSerialNumber() As String

        Try
            Dim HDID As String = ""
            Using searcher As New ManagementObjectSearcher("SELECT * FROM Win32_LogicalDisk")
                Using collection As ManagementObjectCollection = searcher.Get()
                    For Each oReturn As ManagementObject In collection
                        HDID = CType(oReturn("VolumeSerialNumber"), String)
                        Exit For
                    Next
                End Using
            End Using
            Return HDID

        Catch
            Return ""
        End Try

    End Function

    Private Function GetMachineName() As String

        Try
            Dim machineName As String = ""
            Dim mc As New ManagementObjectSearcher("Select * from win32_ComputerSystem")
            Dim moc As ManagementObjectCollection = mc.Get()
            For Each mo As ManagementObject In moc
                machineName += mo.Properties("Name").Value.ToString.Trim()
                Exit For
            Next

            Return machineName

        Catch
            Return ""
        End Try

    End Function

    Private Function GetBIOSSerialNumber() As String

        Dim strDriveLetter As String = "C"
        Dim strWmiPath As String = [String].Format("win32_logicaldisk.deviceid=""{0}:""", strDriveLetter)
        Try
            Dim oDisk As New ManagementObject(strWmiPath)
            Dim oDiskProperties As PropertyData = oDisk.Properties("VolumeSerialNumber")
            Return oDiskProperties.Value.ToString.Trim()
        Catch
            Return ""
        End Try

    End Function

    Private Function GetRegistrationNumber(ByVal HashWord As String) As Integer
        Try
            Dim HashLength As Integer = HashWord.Length
            Dim Total As Integer = 0
            For i As Integer = 0 To HashLength - 1
                Dim CharVal As Char = Convert.ToChar(HashWord.Substring(i, 1))
                Total += Convert.ToInt32(CharVal)
            Next
            Return Total
        Catch
            Return 0
        End Try
    End Function

    Public Function VerifyRegistration(ByVal pProductName As String, ByVal pCustomerName As String, ByVal pOrderID As String, ByVal pRegistrationCodes As String) As Boolean

        Try
            [AS] = New AutoScaleImage()

            [AS].ProductName = pProductName
            [AS].CustomerName = pCustomerName
            [AS].OrderID = pOrderID
            [AS].RegistrationCodes = pRegistrationCodes

            mRegistered = [AS].Verify()

            Return mRegistered

        Catch
            mRegistered = False
            Return False
        End Try

    End Function

    Public Function VerifyActivationKey(ByVal pProductName As String, ByVal pRegistrationCodes As String, ByVal pActivationKey As String) As Boolean

        Try

            Dim myComputerID As String = GetComputerID()

            If myComputerID.Trim.Length = 0 Then Return False

            [AS] = New AutoScaleImage()

            [AS].ProductName = pProductName
            [AS].CustomerName = myComputerID
            [AS].OrderID = pRegistrationCodes
            [AS].RegistrationCodes = pActivationKey

            mRegistered = [AS].Verify()

            Return mRegistered

        Catch
            mRegistered = False
            Return False
        End Try

    End Function

    Public ReadOnly Property Registered() As Boolean
        Get
            Return mRegistered
        End Get
    End Property

    Public ReadOnly Property Activated() As Boolean
        Get
            Return mActivated
        End Get
    End Property
End Class
