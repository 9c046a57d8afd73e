Public Module StringExt
      ''' <summary>
      ''' Truncate a stringwith maxLength and terminates with "..." if cut
      ''' </summary>
      ''' <param name="value">String to truncate</param>
      ''' <param name="maxLength">Lenght of returned string</param>
      ''' <returns></returns>
      ''' <remarks></remarks>
    Function Truncate(value As String, maxLength As Integer) As String
        ' Null and empty input come back unchanged. The ellipsis is added after maxLength
        ' characters, so the result can be three characters longer: ("abcdef", 3) gives "abc...".
        If String.IsNullOrEmpty(value) Then Return value
        Return If(value.Length <= maxLength, value, value.Substring(0, maxLength) + "...")
    End Function
      ''' <summary>
      ''' Return the tail part (maxLength chars) of a string and begin with "..." 
      ''' </summary>
      ''' <param name="value">String to return</param>
      ''' <param name="maxLength">Lenght of returned string</param>
      ''' <returns>Returns the tail part of the string and begin with "..." </returns>
    Function Tail(value As String, maxLength As Integer) As String
        If String.IsNullOrEmpty(value) Then Return value
        ' Keeps the last maxLength characters: ("abcdef", 3) gives "...def".
        Return If(value.Length <= maxLength, value, "..." + value.Substring(value.Length - maxLength))
    End Function

  ''' <summary>
  ''' Return the first and last part of a stringm, cut with with ... in the middle
  ''' </summary>
  ''' <param name="value">String  to truncate and reduce</param>
  ''' <param name="maxLength">Length of the returned string.</param>
  ''' <returns>Return the first and last part of a stringm, cut with with ... in the middle</returns>
    Function HeadAndTail(value As String, maxLength As Integer) As String
        If String.IsNullOrEmpty(value) Then Return value
        ' Each side keeps maxLength \ 2 characters, rounded down. With 52, 26 characters from each
        ' end plus "..." make 55. With 5, "abcdefg" becomes "ab...fg".
        Dim edge As Integer = maxLength \ 2
        ' Strings that already fit are returned whole.
        If value.Length <= maxLength Then Return value
        Return value.Substring(0, edge) + "..." + value.Substring(value.Length - edge)
    End Function

End Module
