Public Class Copyright

    Public Sub New(ByVal _CopyrightOwner As String, ByVal _Year As Integer)
        Me.CopyrightOwner = _CopyrightOwner
        Me.Year1 = _Year
        Me.Is2Years = False
    End Sub

    Public Sub New(ByVal _CopyrightOwner As String, ByVal _Year1 As Integer, ByVal _Year2 As Integer)
        Me.CopyrightOwner = _CopyrightOwner
        Me.Year1 = _Year1
        Me.Year2 = _Year2
        Me.Is2Years = True
    End Sub

    Public Property Year1 As Integer
    Public Property Year2 As Integer
    Public Property Is2Years As Boolean
    Public Property CopyrightOwner As String

    ''' <summary>
    ''' With owner "A", 2009 and 2011 this gives "© A, 2009 - 2011"; the one-year constructor gives
    ''' "© A, 2009", and Year2 is left unused.
    ''' </summary>
    Public Overrides Function ToString() As String
        If Is2Years Then
            Return "© " & CopyrightOwner & ", " & Year1 & " - " & Year2
        Else
            Return "© " & CopyrightOwner & ", " & Year1
        End If
    End Function

End Class
