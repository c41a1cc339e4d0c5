' Shared helpers for converting enums, booleans and null-like values, cleaning text into slugs or
' into names safe for files and paths, and checking window positions against the attached screens;
' each method stands alone and none keeps state.
Option Explicit On
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Drawing
Imports System.Windows.Forms

Public Class Utils

    Public Shared Function ShortGUID() As String
        ' Formats the 32-bit hash of a new GUID's text as lowercase hex, so the result has at most
        ' eight digits.
        Return Guid.NewGuid().ToString().GetHashCode().ToString("x")
    End Function

    Public Shared Function ToEnum(Of T)(ByVal value As String) As T
        Return CType([Enum].Parse(GetType(T), value), T)
    End Function

    Public Shared Function ToEnum(Of T)(ByVal value As Integer) As T
        Return CType([Enum].ToObject(GetType(T), value), T)
    End Function

    Public Shared Function ToEnum(Of T)(ByVal value As Long) As T
        Return CType([Enum].ToObject(GetType(T), value), T)
    End Function

    Public Shared Function ToBoolean(ByVal input As String) As Boolean
        ' Trims and ignores case, so " TRUE " and "1 " give True, while "yes" or any other text
        ' gives False.
        If String.IsNullOrEmpty(input) Then Return False
        Return (input.Trim.ToLower = "true" OrElse input.Trim = "1")
    End Function

    Public Shared Function NotNull(Of T)(ByVal value As T, ByVal defaultValue As T) As T
        ' Falls back to the default for Nothing, DBNull or any value whose text form is empty, so
        ' an empty string also becomes the default.
        If IsNothing(value) OrElse String.IsNullOrEmpty(value.ToString()) OrElse IsDBNull(value) Then
            Return defaultValue
        End If
        Return value
    End Function

    Public Shared Function NotNull(Of T)(ByVal Row As DataRow, ByVal Column As String, ByVal DefaultValue As T) As T
        ' Reads the cell as Object and lets the return convert it to T, so a DBNull cell yields
        ' DefaultValue.
        Return NotNull(Of Object)(Row(Column), DefaultValue)
    End Function

    Public Shared Function ConvertTextToSlug(s As String) As String
        Dim sb As New StringBuilder
        ' Starting as True skips leading whitespace and collapses runs of whitespace into one
        ' dash.
        Dim lastWasDash As Boolean = True
        ' Punctuation is dropped without adding a dash, so "  Hello, World! " becomes
        ' "hello-world".
        For Each ch As Char In s
            If Char.IsLetterOrDigit(ch) Then
                sb.Append(Char.ToLower(ch))
                lastWasDash = False
            ElseIf Char.IsWhiteSpace(ch) AndAlso Not lastWasDash Then
                sb.Append("-"c)
                lastWasDash = True
            End If
        Next
        ' A trailing whitespace run leaves one dash at the end, which is cut off here.
        If lastWasDash AndAlso sb.Length > 0 Then
            sb.Length -= 1   'remove last -
        End If
        Return sb.ToString
    End Function

    Public Shared Function RemoveInvalidCharacters(ByVal pString As String) As String
        Dim Result As String = pString

        Try
            ' Each pattern from InvalidChars is stripped in turn; then "a  b...c" becomes "a b.c".
            Result = Regex.Replace(Result, InvalidChars.UnicodeSurrogates, String.Empty)
            Result = Regex.Replace(Result, InvalidChars.Emojis, String.Empty)
            Result = Regex.Replace(Result, InvalidChars.Filenames, String.Empty)
            Result = Regex.Replace(Result, InvalidChars.Paths, String.Empty)
            Result = Regex.Replace(Result, "\s{2,}", " ")
            Result = Regex.Replace(Result, "\.{2,}", ".")
            Result = Result.Trim()
            Return Result
        Catch ex As Exception
            ' If any regex throws, the text cleaned so far is returned rather than the input.
            Return Result
        End Try
    End Function

    Public Shared Function IsVisibleOnAnyScreen(Location As Point) As Boolean
        Try
            ' Tests a 1x1 rectangle at the point against each screen's working area, which
            ' excludes docked taskbars.
            Dim Area As New Rectangle(Location, New Size(1, 1))

            For Each Screen As Screen In Screen.AllScreens
                If (Screen.WorkingArea.IntersectsWith(Area)) Then
                    Return True
                End If
            Next

            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function SizeIsVisible(Size As Size) As Boolean
        ' Zero counts as valid, so only a negative width or height returns False.
        If Size.Width >= 0 And Size.Height >= 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function LocationIsVisible(Location As Point) As Boolean
        ' Only a negative coordinate fails; a point on another screen with negative coordinates is
        ' reported as not visible.
        If Location.X >= 0 And Location.Y >= 0 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
