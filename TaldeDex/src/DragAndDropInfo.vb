''' <summary>
''' Decodes text that the platform drops into a cell: FIX-style tag=value fields separated by SOH
''' or "|". Each tag 55 adds a symbol and each tag 1 an account, in the order they come, so text
''' with neither tag, such as anything typed by hand, decodes to nothing.
''' </summary>
Public Class DragAndDropInfo
    Public m_listSymb As New List(Of String)
    Public m_listAcct As New List(Of String)

    Public Sub DecodeFixString(ByVal strText As String)
        For Each strField As String In strText.Split(ChrW(1), "|"c)
            Dim nPos As Integer = strField.IndexOf("="c)
            ' A field without "=" or without a value carries nothing to decode.
            If nPos > 0 AndAlso nPos < strField.Length - 1 Then
                Select Case strField.Substring(0, nPos)
                    Case "55"
                        m_listSymb.Add(strField.Substring(nPos + 1))
                    Case "1"
                        m_listAcct.Add(strField.Substring(nPos + 1))
                End Select
            End If
        Next
    End Sub
End Class
