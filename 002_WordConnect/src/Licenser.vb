Imports System.Xml

Public Class Licenser

#Region "Private Member Variables"
    ''' <summary>
    ''' Product number this instance accepts; ValidateKey requires the number decoded from the key
    ''' to equal it.
    ''' </summary>
    Private _ProductID As Int32
    Private _KeyFileName As String
    ''' <summary>
    ''' Raw result of the hash check; the Licensed getter applies the trial limit on top of it.
    ''' </summary>
    Private _Licensed As Boolean = False
    Private _KeyData As LicKeyData
    ''' <summary>
    ''' Year 1900 marks that there is no trial limit; Validate replaces it only when Name3 carries a
    ''' parsable date.
    ''' </summary>
    Private _TrialLimitDate As Date = New Date(1900, 1, 1)
#End Region

    ''' <summary>
    ''' Set from outside when the key's version is too old for the host; nothing in this class reads
    ''' it.
    ''' </summary>
    Public KeyNotValid As Boolean = False

#Region "Properties"
    Public ReadOnly Property KeyData() As LicKeyData
        Get
            KeyData = _KeyData
        End Get
    End Property

    Public ReadOnly Property IsTrialLimited() As Boolean
        Get
            IsTrialLimited = (Not (_TrialLimitDate.Year = 1900))
        End Get
    End Property

    Public ReadOnly Property IsTrialOver() As Boolean
        Get
            If IsTrialLimited Then
                ' The limit date itself is still usable, because the trial ends at the midnight
                ' that starts the following day.
                Return (Now >= _TrialLimitDate.AddDays(1))
            End If
            Return False

        End Get
    End Property

    Public Property Licensed() As Boolean
        Get
            ' A trial key counts only while the hash check passed and the trial has not ended. The
            ' setter writes only the raw flag, so the trial check still applies after setting
            ' True.
            If IsTrialLimited Then
                If (Not IsTrialOver) And (_Licensed = True) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return _Licensed
            End If
        End Get

        Set(ByVal Value As Boolean)
            _Licensed = Value
        End Set
    End Property

#End Region

#Region "Constructor"
    Public Sub New(ByVal ProductID As Integer)
        _ProductID = ProductID
        _KeyFileName = ""
        Call Validate()
    End Sub

    Public Sub New(ByVal ProductID As Integer, ByVal KeyFileName As String)
        _ProductID = ProductID
        _KeyFileName = KeyFileName
        Call Validate()
    End Sub
#End Region

    ''' <summary>
    ''' Load runs the hash check first, then a Name3 ending in the trial marker yields the limit
    ''' date. The text before the marker must be exactly 10 characters: day from positions 0-1,
    ''' month from 3-4 and year from 6-9, with any separator. A bad number or a missing Name3 is
    ''' swallowed, which leaves no trial limit.
    ''' </summary>
    Private Sub Validate()
        Load(_KeyFileName)
        Try
            If _KeyData.Name3.Trim.EndsWith("----time-limited----") Then
                Dim d As String
                d = _KeyData.Name3.Trim.Replace("----time-limited----", "")
                If d.Length = 10 Then
                    _TrialLimitDate = New Date(CInt(d.Substring(6, 4)), CInt(d.Substring(3, 2)), CInt(d.Substring(0, 2)))
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#Region "Load License File"
    ''' <summary>
    ''' Reads name1, name2, name3 and regkey from child elements of a top-level license element.
    ''' Unknown elements are ignored, and a later duplicate overwrites an earlier one. The return
    ''' value only reports whether the XML could be read, and decoding and the hash check run even
    ''' when it could not.
    ''' </summary>
    Private Function Load(ByVal strFileName As String) As Boolean
        Load = True
        Dim doc As New XmlDocument
        ' Stops the parser from resolving external resources, such as DTDs, that the file refers
        ' to.
        doc.XmlResolver = Nothing
        Try
            doc.Load(strFileName)

            For Each root As XmlNode In doc.ChildNodes
                If root.NodeType = XmlNodeType.Element Then
                    If root.Name.Equals("license") Then
                        For Each node As XmlNode In root.ChildNodes
                            If node.NodeType = XmlNodeType.Element Then
                                If node.Name.Equals("name1") Then
                                    _KeyData.Name1 = node.InnerText
                                ElseIf node.Name.Equals("name2") Then
                                    _KeyData.Name2 = node.InnerText
                                ElseIf node.Name.Equals("name3") Then
                                    _KeyData.Name3 = node.InnerText
                                    ' OrgName3 keeps the text as written, while Name3 may be
                                    ' rewritten below, and the rewritten form is what the hash
                                    ' covers.
                                    _KeyData.OrgName3 = _KeyData.Name3
                                    If _KeyData.Name3.StartsWith("Full Demo until : ") Then
                                        ' Turns the demo prefix into the suffix marker that
                                        ' Validate looks for, keeping the date text in front of
                                        ' it.
                                        _KeyData.Name3 = _KeyData.Name3.Replace("Full Demo until : ", "").Trim() + "----time-limited----"
                                    End If
                                ElseIf node.Name.Equals("regkey") Then
                                    _KeyData.Key = node.InnerText
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            Load = False
        End Try
        GetDataFromKey()
        Call ValidateKey()
    End Function

    ''' <summary>
    ''' The key's product number must match, and the first 15 characters of the rebuilt key must
    ''' equal the stored key, ignoring case. Those characters cover the hash and the licence block,
    ''' while the version digits enter only through the hash. Any exception leaves the result False.
    ''' </summary>
    Private Sub ValidateKey()
        _Licensed = False
        Try
            If _KeyData.ProductID = _ProductID Then
                If String.Compare(GetKeyFromData(), 0, _KeyData.Key, 0, 15, True) = 0 Then
                    _Licensed = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The key is laid out as HHHH-PPLL-LLLL-VVVV in hex: the product at 5-6, a six-digit licence
    ''' block at 7-8 and 10-13, and the version at 15-18. Each part that is missing or not hex
    ''' becomes 0.
    ''' </summary>
    Private Sub GetDataFromKey()
        Dim str As String
        Try
            str = _KeyData.Key.Substring(5, 2)
            _KeyData.ProductID = Convert.ToInt32(str, 16)
        Catch ex As Exception
            _KeyData.ProductID = 0
        End Try
        Try
            str = _KeyData.Key.Substring(7, 2) & _KeyData.Key.Substring(10, 4)
            _KeyData.Licenses = Convert.ToInt32(str, 16)
        Catch ex As Exception
            _KeyData.Licenses = 0
        End Try
        ' The licence block holds Licenses*100000+Serial; for example 04C419 is 312345, which
        ' gives Serial 12345 and Licenses 3.
        _KeyData.Serial = _KeyData.Licenses Mod 100000
        _KeyData.Licenses \= 100000

        Try
            str = _KeyData.Key.Substring(15, 4)
            _KeyData.VersionMajor = Convert.ToInt32(str, 16)
        Catch ex As Exception
            _KeyData.VersionMajor = 0
        End Try
        ' The version holds Major*1000+Minor, so 2AF8 (11000) decodes to 11.0.
        _KeyData.VersionMinor = _KeyData.VersionMajor Mod 1000

        _KeyData.VersionMajor \= 1000
    End Sub

    ''' <summary>
    ''' Rebuilds the key from the decoded fields in the layout GetDataFromKey reads. With a
    ''' four-digit hash, inserting the dash at 9 splits the six licence digits into 2+4, so a
    ''' matching key round-trips.
    ''' </summary>
    Private Function GetKeyFromData() As String
        Dim licStr As String
        Dim verStr As String
        licStr = ((_KeyData.Licenses * 100000 + _KeyData.Serial)).ToString("X6")
        verStr = ((_KeyData.VersionMajor * 1000 + _KeyData.VersionMinor)).ToString("X4")

        GetKeyFromData = String.Concat(CalcNameHash() & "-" & (_KeyData.ProductID).ToString("X2") & licStr).Insert(9, "-") & "-" & verStr
    End Function
#End Region

    Private Function CalcNameHash() As String
        Dim Hash As Int32
        Dim iTemp As Int32
        Dim ch1 As Int32
        Dim ch2 As Int32
        Dim name As String

        ' Integer division binds tighter than Xor, so the seed is ProductID Xor (Serial \
        ' (Licenses+10)) Xor (version number \ 10).
        iTemp = _KeyData.ProductID Xor _KeyData.Serial \ (_KeyData.Licenses + 10) Xor ((_KeyData.VersionMajor * 1000 + _KeyData.VersionMinor) \ 10)
        ' Name2 and Name3 are inserted at 30 and 60 of the padded Name1, which pushes later text
        ' to the right. Only the first 90 characters are hashed, as 45 pairs.
        name = _KeyData.Name1.PadRight(90, " "c)
        name = name.Insert(30, _KeyData.Name2)
        name = name.Insert(60, _KeyData.Name3)
        For Hash = 0 To 44
            ch1 = Convert.ToInt32(name.Chars(2 * Hash))
            ch2 = Convert.ToInt32(name.Chars(2 * Hash + 1))
            ' Each pair contributes, by Xor, the product of the low bytes of its two characters.
            iTemp = iTemp Xor ((ch1 And &HFF) * (ch2 And &HFF))
        Next
        CalcNameHash = iTemp.ToString("X4")

    End Function

End Class
