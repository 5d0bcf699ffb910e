Imports System.Collections.Generic
Imports System.IO

''' <summary>
''' Legge e scrive le voci di un file ini: [Sezione] e Voce=valore, con nomi senza distinzione
''' di maiuscole. Le PutValue restano in memoria fino a Commit.
''' </summary>
Public Class GetPut
    'Righe del file, lette quando si imposta FileName
    Private m_lines As New List(Of String)
    Private m_fileName As String = String.Empty
    Private m_isLastOpOk As Boolean = False
    '
    Public SectionName As String = String.Empty
    Public EntryName As String = String.Empty
    Public DefaultValue As String = String.Empty
    Public SetValue As String = String.Empty
    '
    'Impostare il file lo rilegge e scarta le PutValue non salvate
    Public Property FileName() As String
        Get
            Return m_fileName
        End Get
        Set(ByVal p_value As String)
            Try
                m_fileName = p_value
                m_lines.Clear()
                If File.Exists(p_value) Then
                    m_lines.AddRange(File.ReadAllLines(p_value))
                End If
            Catch ex As Exception
                Throw
            End Try
        End Set
    End Property
    '
    Public ReadOnly Property IsLastOpOk() As Boolean
        Get
            Return m_isLastOpOk
        End Get
    End Property
    '
    'Valore di EntryName in [SectionName], DefaultValue se manca file, sezione o voce
    Public ReadOnly Property GetValue() As String
        Get
            Try
                Dim v_first As Integer = FindSection()
                If v_first < 0 Then
                    Return DefaultValue
                End If
                Dim v_line As Integer = FindEntry(v_first)
                If v_line < 0 Then
                    Return DefaultValue
                End If
                Return m_lines(v_line).Substring(m_lines(v_line).IndexOf("="c) + 1).Trim
            Catch ex As Exception
                Throw
            End Try
        End Get
    End Property
    '
    'Sostituisce la voce, o la aggiunge alla sua sezione, o aggiunge la sezione
    Public Sub PutValue()
        Try
            Dim v_newline As String = EntryName & "=" & SetValue
            Dim v_first As Integer = FindSection()
            If v_first < 0 Then
                m_lines.Add("[" & SectionName & "]")
                m_lines.Add(v_newline)
                Return
            End If
            Dim v_line As Integer = FindEntry(v_first)
            If v_line >= 0 Then
                m_lines(v_line) = v_newline
                Return
            End If
            'Dopo l'ultima riga non vuota della sezione
            Dim v_last As Integer = v_first - 1
            For i As Integer = v_first To m_lines.Count - 1
                If IsSection(m_lines(i)) Then Exit For
                If m_lines(i).Trim.Length > 0 Then v_last = i
            Next
            m_lines.Insert(v_last + 1, v_newline)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '
    'Scrive FileName con le righe in memoria
    Public Sub Commit()
        Try
            File.WriteAllLines(m_fileName, m_lines.ToArray)
            m_isLastOpOk = True
        Catch ex As Exception
            m_isLastOpOk = False
        End Try
    End Sub
    '
    'Prima riga dopo [SectionName], -1 se la sezione manca
    Private Function FindSection() As Integer
        For i As Integer = 0 To m_lines.Count - 1
            If IsSection(m_lines(i)) AndAlso _
               String.Equals(m_lines(i).Trim.Trim("["c, "]"c).Trim, SectionName, StringComparison.OrdinalIgnoreCase) Then
                Return i + 1
            End If
        Next
        Return -1
    End Function
    '
    'Riga di EntryName nella sezione che inizia a p_first, -1 se manca
    Private Function FindEntry(ByVal p_first As Integer) As Integer
        For i As Integer = p_first To m_lines.Count - 1
            If IsSection(m_lines(i)) Then Exit For
            Dim v_eq As Integer = m_lines(i).IndexOf("="c)
            If v_eq > 0 AndAlso Not m_lines(i).TrimStart.StartsWith(";") AndAlso _
               String.Equals(m_lines(i).Substring(0, v_eq).Trim, EntryName, StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Return -1
    End Function
    '
    Private Shared Function IsSection(ByVal p_line As String) As Boolean
        Return p_line.Trim.StartsWith("[") AndAlso p_line.Trim.EndsWith("]")
    End Function
End Class
