Imports System.Xml

''' <summary>
''' XmlNameTable that never interns. Each name read comes back as its own string instance, so names
''' must be compared by value, not by reference. No table is kept, so memory does not grow with the
''' number of distinct names in large files.
''' </summary>
Friend Class NoOpNameTable
Inherits XmlNameTable

'        /// <summary>
'        /// Returns the given string without adding it to a table.
'        /// </summary>
'        /// <param name="array">String to be added.</param>
'        /// <returns>Same string.</returns>
Public Overrides Function Add(array As String) As String
    Return array
End Function


'        /// <summary>
'        /// Returns a new string built from the given characters.
'        /// </summary>
'        /// <param name="array"><see cref="Char" /> array.</param>
'        /// <param name="offset">The position in the array at which to start.</param>
'        /// <param name="length">The number of characters in the string.</param>
'        /// <returns>The new string, or an empty string when length is 0.</returns>
Public Overrides Function Add(array As Char(), offset As Integer,
length As Integer) As String
' A zero length returns String.Empty without touching the array. Otherwise an offset or length
' outside the array makes the String constructor throw ArgumentOutOfRangeException.
If 0 = length Then
    Return String.Empty
End If

' Each call builds a new instance, so the same name read twice gives two different string objects.
Return New String(array, offset, length)
End Function

'        /// <summary>
'        /// Returns the given string.
'        /// </summary>
'        /// <param name="array">String to look for.</param>
'        /// <returns>Same string.</returns>
Public Overrides Function [Get](array As String) As String
    Return array
End Function


'        /// <summary>
'        /// Returns a new string built from the given characters.
'        /// </summary>
'        /// <param name="array"><see cref="Char" /> array to search for the string.</param>
'        /// <param name="offset">The position in the array at which to start.</param>
'        /// <param name="length">The number of characters in the string.</param>
'        /// <returns>The new string, or an empty string when length is 0.</returns>
Public Overrides Function [Get](array As Char(),
offset As Integer,
length As Integer) As String
' Same rule as Add: there is no lookup, so Get never reports a name as missing.
If 0 = length Then
    Return String.Empty
End If

Return New String(array, offset, length)
End Function

End Class
