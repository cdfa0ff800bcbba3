''' <summary>
''' Provides methods that are similar to those in VB6 (and earlier versions).
''' They can be used to ease porting from the earlier versions, or for use in
''' new code by developers who prefer these methods.
''' </summary>
Friend Class VB6Strings
#Region "Left"

    ''' <summary>
    ''' Returns the left-most part of a <see cref="string" />.
    ''' </summary>
    ''' <param name="stTarget">The string.</param>
    ''' <param name="iLength">Length, in characters, of the desired string.</param>
    ''' <returns>
    ''' The left-most part of the string. If the length requested is longer than 
    ''' the string, the function returns a string with the same number of
    ''' characters as the string and does not add nulls or spaces. If 
    ''' iLength is 0, the function returns string.Empty (i.e., "").
    ''' </returns>
    public shared function Left(byval stTarget as string, _
        byval iLength as integer) as string

        dim stRetVal as string

        if iLength <= stTarget.Length then
            stRetVal = stTarget.Substring(0, iLength)
        else
            stRetVal = stTarget
        end if

        return stRetVal

    end function

#End Region 'Left
#Region "Mid"

    ''' <summary>
    ''' Returns a portion of a <see cref="String" /> that starts at a
    ''' specified position, up until the end of the string.
    ''' </summary>
    ''' <param name="stTarget">The string.</param>
    ''' <param name="iStart">
    ''' The position in the string at which to begin. This is a one-based (i.e.,
    ''' the first position is index {position} 1 (one), not index 0 (zero)).
    ''' </param>
    ''' <returns>
    ''' If iStart is greater than the length, or if string is
    ''' String.Empty, an empty string (String.Empty) is returned.
    ''' </returns>
    Public Shared Function Mid(ByVal stTarget As String, _
        ByVal iStart As Integer) As String

        Dim stRetVal As String

        If iStart <= stTarget.Length Then
            stRetVal = stTarget.Substring(iStart - 1)
        Else
            stRetVal = String.Empty
        End If

        Return stRetVal

    End Function

    ''' <summary>
    ''' Returns a portion of a <see cref="String" /> 
    ''' </summary>
    ''' <param name="stTarget">The string.</param>
    ''' <param name="iStart">
    ''' The position in the string at which to begin. This is a one-based (i.e.,
    ''' the first position is index {position} 1 (one), not index 0 (zero)).
    ''' </param>
    ''' <param name="iLength">
    ''' Length, in characters, of the desired string (if there are sufficient
    ''' characters).
    ''' </param>
    ''' <returns>
    ''' If iStart is greater than the length, or if string is
    ''' String.Empty, an empty string (String.Empty) is returned.
    ''' </returns>
    ''' <remarks>
    ''' <para>
    ''' If there are less than iLength characters in the string starting at
    ''' iStart, the rest of the string from iStart to the end of the string 
    ''' is returned.
    ''' </para>
    ''' </remarks>
    Public Shared Function Mid(ByVal stTarget As String, _
        ByVal iStart As Integer, ByVal iLength As Integer) As String

        Dim stRetVal As String

        If iStart <= stTarget.Length Then
            If iStart + iLength - 1 <= stTarget.Length Then
                stRetVal = stTarget.Substring(iStart - 1, iLength)
            Else
                stRetVal = stTarget.Substring(iStart - 1)
            End If
        Else
            stRetVal = String.Empty
        End If

        Return stRetVal

    End Function

#End Region 'Mid
#Region "Right"

    ''' <summary>
    ''' Returns the right-most part of a <see cref="string" />.
    ''' </summary>
    ''' <param name="stTarget">The string.</param>
    ''' <param name="iLength">Length, in characters, of the desired string.</param>
    ''' <returns>
    ''' The right-most part of the string. If the length requested is longer than 
    ''' the string, the function returns a string with the same number of
    ''' characters as the string and does not add nulls or spaces. If 
    ''' iLength is 0, the function returns string.Empty (i.e., "").
    ''' </returns>
    Public Shared Function Right(ByVal stTarget As String, _
        ByVal iLength As Integer) As String

        Dim stRetVal As String

        If iLength <= stTarget.Length Then
            stRetVal = stTarget.Substring(stTarget.Length - iLength)
        Else
            stRetVal = stTarget
        End If

        Return stRetVal

    End Function

#End Region 'Right

End Class ' VB6Strings
