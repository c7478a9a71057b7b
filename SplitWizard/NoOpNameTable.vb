' Implements an XmlNameTable that keeps no table: Add and Get return the given string or a fresh
' copy of the character range, so equal names are not pooled into shared references.
Imports System.Xml

Public Class NoOpNameTable
    Inherits System.Xml.XmlNameTable

    Public Overrides Function Add(ByVal array As String) As String
        Return array
    End Function

    Public Overrides Function Add(ByVal array() As Char, ByVal offset As Integer, ByVal length As Integer) As String
        ' A zero-length range returns String.Empty before the array is read.
        If (length = 0) Then
            Return String.Empty
        End If
        Return New String(array, offset, length)
    End Function

    ''' <summary>
    ''' Returns the argument instead of Nothing, so a lookup never reports a name as absent.
    ''' </summary>
    Public Overrides Function [Get](ByVal array As String) As String
        Return array
    End Function

    Public Overrides Function [Get](ByVal array() As Char, ByVal offset As Integer, ByVal length As Integer) As String
        If (length = 0) Then
            Return String.Empty
        End If
        Return New String(array, offset, length)
    End Function

End Class
