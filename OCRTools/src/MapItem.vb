Imports System
''' <summary>
''' Marked serializable so BinaryFormatter can write it as part of a Mapping, which stores every
''' field below in the .OCR file.
''' </summary>
<Serializable()> _
Public NotInheritable Class MapItem
    Implements IComparable

#Region " Fields "

    Public CodeValue As Integer
    Public CodeChar As String
    Public CodeDescription As String
    Public TargetOutput As Integer   'NN Neutron Layer Index

    Public Parts As Integer
    Public Holes As Integer
    Public NotUsed As Integer
    Public MaxHorizontalBreaks As Integer
    Public MinVerticalBreaks As Integer
    Public MinHorizontalBreaks As Integer
    Public CustomRule As Integer

    Public Twin1 As Integer
    Public Twin2 As Integer
    Public Twin3 As Integer

    Public NumberOfDots As Integer

#End Region

#Region " Boolean Features "

    Public Disable As Boolean
    Public Disjoint As Boolean
    Public TopHalf As Boolean
    Public BottomHalf As Boolean
    Public CenterLine As Boolean
    Public StemTop As Boolean
    Public StemBottom As Boolean
    Public StemRight As Boolean
    Public StemLeft As Boolean
    Public HoleTop As Boolean
    Public HoleBottom As Boolean
    Public HoleMiddle As Boolean
    Public HorizontalLine As Boolean
    Public VerticalLine As Boolean
    Public IsForeign As Boolean
    Public DiagonalLeft As Boolean
    Public DotTop As Boolean
    Public DotBottom As Boolean

    Public ZoneAPrefix As Boolean
    Public ZoneA As Boolean
    Public ZoneB As Boolean
    Public ZoneC As Boolean

    Public HasTwin As Boolean
    ''' <summary>
    ''' ReadFromFile with a case type compares this against the requested type, so only items with a
    ''' matching network type are kept.
    ''' </summary>
    Public NetworkType As CaseType

#End Region

#Region " ToString Override "

    ''' <summary>
    ''' Pads the code to three digits, so CodeValue 65 with description "Letter A" gives "065 :
    ''' Letter A"; codes of 1000 or more print in full.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return CodeValue.ToString("000") & " : " & CodeDescription
    End Function

#End Region

#Region " Icomparable Implementation "

    ''' <summary>
    ''' Orders items by CodeValue alone, and ArrayList.Sort uses this when a mapping is saved. An
    ''' argument that is not a MapItem fails the cast, and Nothing fails on the field access.
    ''' </summary>
    Private Function Icomparable_CompareTo(ByVal pObject As Object) As Integer Implements IComparable.CompareTo

        Dim iMap As MapItem = CType(pObject, MapItem)

        If CodeValue > iMap.CodeValue Then
            Return 1
        ElseIf CodeValue < iMap.CodeValue Then
            Return -1
        Else
            Return 0
        End If

    End Function

#End Region

#Region " Properties "

    ''' <summary>
    ''' Alias for TargetOutput: both names read and write the same field.
    ''' </summary>
    Public Property ID() As Integer
        Get
            Return TargetOutput
        End Get
        Set(ByVal Value As Integer)
            TargetOutput = Value
        End Set
    End Property

    Public ReadOnly Property UnicodeCharacter() As String
        Get
            ' Convert.ToChar throws OverflowException for codes outside 0 to 65535.
            Return (Convert.ToChar(CodeValue)).ToString
        End Get
    End Property

    Public ReadOnly Property UnicodeHexadecimal() As String
        Get
            ' No padding is added, so CodeValue 255 gives "U+FF" rather than a four-digit form.
            Return "U+" + CodeValue.ToString("X")
        End Get
    End Property

    Public ReadOnly Property Hexidecimal() As String
        Get
            Return CodeValue.ToString("X")
        End Get
    End Property

    Public Property DotConfigurationType() As DotType

        Get
            ' The enum is kept as its integer in NumberOfDots, and any stored integer casts to
            ' DotType even if it names no defined member.
            Return CType(NumberOfDots, DotType)
        End Get

        Set(ByVal Value As DotType)
            NumberOfDots = CInt(Value)
        End Set

    End Property

    Public Property CustomRuleType() As RuleType

        Get
            ' Same integer-backed pattern as DotConfigurationType, stored in CustomRule.
            Return CType(CustomRule, RuleType)
        End Get

        Set(ByVal Value As RuleType)
            CustomRule = CInt(Value)
        End Set

    End Property

#End Region

End Class
