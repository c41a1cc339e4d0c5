Option Explicit On

''' <summary>
''' Regular expression patterns for characters that Utils.RemoveInvalidCharacters strips.
''' </summary>
Public Class InvalidChars
    ''' <summary>A surrogate code unit that has no partner (a lone high or low surrogate).</summary>
    Public Shared ReadOnly UnicodeSurrogates As String = "[\uD800-\uDBFF](?![\uDC00-\uDFFF])|(?<![\uD800-\uDBFF])[\uDC00-\uDFFF]"
    ''' <summary>Emoji and pictographs: surrogate pairs of the supplementary planes, and the BMP symbol blocks.</summary>
    Public Shared ReadOnly Emojis As String = "[\uD800-\uDBFF][\uDC00-\uDFFF]|[\u2600-\u27BF\u2B00-\u2BFF\uFE0F\u200D]"
    ''' <summary>Characters a file name can't hold.</summary>
    Public Shared ReadOnly Filenames As String = "[" & Text.RegularExpressions.Regex.Escape(New String(IO.Path.GetInvalidFileNameChars()) & "<>:""/\|?*") & "]"
    ''' <summary>Characters a path can't hold.</summary>
    Public Shared ReadOnly Paths As String = "[" & Text.RegularExpressions.Regex.Escape(New String(IO.Path.GetInvalidPathChars()) & "<>""|") & "]"
End Class
