''' <summary>
''' Funzioni comuni ai programmi GIS.
''' </summary>
Public Class CommonFX
    'Testo x.xx.xxxx.xxxx --> versione, es. "3.0.0116.0901"
    Public Shared Function CFX_String2VGist(ByVal p_text As String) As Version
        Try
            Return New Version(p_text.Trim)
        Catch ex As Exception
            Throw
        End Try
    End Function
    '
    'Versione --> testo x.xx.xxxx.xxxx, es. 3.0.116.901 --> "3.0.0116.0901"
    Public Shared Function CFX_Ver2String(ByVal p_version As Version) As String
        Try
            With p_version
                Return .Major.ToString & "." & .Minor.ToString & "." & _
                       .Build.ToString("0000") & "." & .Revision.ToString("0000")
            End With
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
