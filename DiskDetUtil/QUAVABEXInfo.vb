Public Class QUAVABEXVersion
    Private prpVer As System.Version

    ''' <summary>
    ''' Zero pool that ZeroPad pads from, so inLen must not exceed its 36 characters.
    ''' </summary>
    Const Zeros As String = "000000000000000000000000000000000000"

    ''' <summary>
    ''' A string that System.Version cannot parse throws to the caller, and a missing build
    ''' part counts as 0, so "2.5" is "2.5.0".
    ''' </summary>
    Sub New(ByVal inVer As String)
        Try : prpVer = New System.Version(inVer)
        Catch ex As Exception 'passed on, so a caller's Try keeps the version it had
            Throw
        End Try
        If prpVer.Build < 0 Then prpVer = New System.Version(prpVer.Major, prpVer.Minor, 0)
    End Sub

    ''' <summary>
    ''' Eight fixed-width digits, so "1.2.34" gives "01020034".
    ''' </summary>
    Public ReadOnly Property Block8() As String
        Get
            Return ZeroPad(prpVer.Major, 2) + ZeroPad(prpVer.Minor, 2) + ZeroPad(prpVer.Build, 4)
        End Get
    End Property

    Public ReadOnly Property Rel() As Integer
        Get
            Return prpVer.Major
        End Get
    End Property

    Public ReadOnly Property Modif() As Integer
        Get
            Return prpVer.Minor
        End Get
    End Property

    Public ReadOnly Property PTF() As Integer
        Get
            Return prpVer.Build
        End Get
    End Property

    Public ReadOnly Property DotDec() As Object
        Get
            Return prpVer.Major & "." & prpVer.Minor & "." & ZeroPad(prpVer.Build, 4)
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return prpVer.Major & "." & prpVer.Minor & "." & ZeroPad(prpVer.Build, 4)
    End Function

    ''' <summary>
    ''' Left-pads with zeros to inLen characters, and longer values lose their leading digits, so
    ''' ZeroPad(12345, 4) gives "2345".
    ''' </summary>
    Private Function ZeroPad(ByVal inVal As Integer, ByVal inLen As Integer) As String
        Return Right(Zeros & inVal, inLen)
    End Function

End Class

Public Class QUAVABEXInfo
    Public QUAVABEXName As String = "Sample Software Company"
    Public QUAVABEXAddr1 As String = "100 Sample Road"
    Public QUAVABEXAddr2 As String = ""
    Public QUAVABEXCity As String = "Springfield"
    Public QUAVABEXState As String = "Sample State"
    Public QUAVABEXZip9 As String = "00000"
    ''' <summary>
    ''' Relies on QUAVABEXZip9 being declared, and so initialised, first.
    ''' </summary>
    Public QUAVABEXZip5 As String = Mid(QUAVABEXZip9, 1, 5)
    Public QUAVABEXPhone As String = "1-555-555-0100"
    Public QUAVABEXFax As String = "1-555-555-0101"
    Public QUAVABEXTechEmail As String = "Tech@sample.example"
    Public QUAVABEXSalesEmail As String = "Sales@sample.example"
    Public QUAVABEXHomePage As String = "http://www.sample.example"
End Class
