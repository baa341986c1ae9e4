''' <summary>
''' Pins down the shared string helpers by asserting exact outputs for fixed inputs. The tests cover
''' path splitting, text clean-up, byte-to-text conversion, number and character checks, and
''' file-name and XML escaping. Many of the cases are edge cases, such as a path with no folder,
''' empty input or out-of-range offsets, so any change to these behaviours shows up here.
''' </summary>
Public Class StringFunctionsTests
    <Fact>
    Public Sub PathAndFileNameParts()
        Assert.Equal("a.vob", GetFilenameFromPathFile("C:\dvd\a.vob"))
        Assert.Equal("a.vob", GetFilenameFromPathFile("a.vob"))
        Assert.Equal("C:\dvd", GetPathFromPathFile("C:\dvd\a.vob"))
        Assert.Equal("", GetPathFromPathFile("a.vob"))
        Assert.Equal("C:\", GetVolumeFromPathFile("C:\dvd\a.vob"))
        Assert.Equal("", GetVolumeFromPathFile("a.vob"))
        Assert.Equal("clip", StripExtension("clip.vob"))
        ' StripExtension cuts at the last dot even when that dot is inside a folder name, so
        ' "C:\dvd.x\clip" loses ".x\clip".
        Assert.Equal("C:\dvd", StripExtension("C:\dvd.x\clip"))
        Assert.Equal("", StripExtension(".vob"))
        Assert.Equal("vob", GetExtension("clip.vob"))
        ' With no dot, GetExtension returns the whole input rather than an empty string.
        Assert.Equal("clip", GetExtension("clip"))
        ' Only one trailing backslash is removed, and a trailing forward slash is kept.
        Assert.Equal("C:\dvd\", RemoveTrailingSlash("C:\dvd\\"))
        Assert.Equal("C:/dvd/", RemoveTrailingSlash("C:/dvd/"))
        Assert.Equal("C:\dvd", RemoveDoubleSlash("C:\\dvd"))
        ' Backslashes are literal in Visual Basic strings, so this input holds a real doubled
        ' backslash, and it is expected to survive while the one after "C:" is collapsed.
        Assert.Equal("a\\b", RemoveDoubleSlash("a\\b"))
    End Sub

    <Fact>
    Public Sub TextCleanUp()
        Assert.Equal("abc", TrimNull("abc" & Chr(0) & "def"))
        Assert.Equal("From where?", TrimSpaces("From where?     "))
        Assert.Equal("The Avengers Program", RemoveBracketedText("The Avengers Program (1961)"))
        ' Closed groups and an unclosed "(c" tail are dropped, and the spaces around them collapse
        ' to one.
        Assert.Equal("Title x", RemoveBracketedText("Title (1961) x (b) (c"))
        Assert.Equal("a b", RemoveDuplicateSpaces("a    b"))
        Assert.Equal("ab ", RemoveTrailingSpace("ab  "))
        Assert.Equal("x", RemoveLeadingJunk(vbTab & vbCrLf & "x"))
        Assert.Equal("", RemoveLeadingJunk(vbLf))
        Assert.Equal("a" & vbTab & "bc", StripToXML("a" & vbTab & "b" & vbCrLf & "c"))
    End Sub

    <Fact>
    Public Sub ByteArraysToText()
        Dim bytes As Byte() = {65, 66, 67, 68, 69, 70, 71, 72, 73, 74}
        Assert.Equal("A B ", ConvertByteArrayToString({65, 0, 66, 200}))
        Assert.Equal("A B", ConvertByteArrayNullTermToString({65, 9, 66, 0, 67}))
        Assert.Equal("EFG", ConvertByteArrayBlockToString(bytes, 4, 3))
        Assert.Equal("EFGHIJ", ConvertByteArrayBlockToString(bytes, 4, 6))
        ' Reads are clamped to the array's end: offset 7 with length 5 on 10 bytes gives 3
        ' characters, and offset 10 gives none.
        Assert.Equal("HIJ", ConvertByteArrayBlockToString(bytes, 7, 5))
        Assert.Equal("J", ConvertByteArrayBlockToString(bytes, 9, 1))
        Assert.Equal("", ConvertByteArrayBlockToString(bytes, 10, 1))
        Assert.Equal("", ConvertByteArrayBlockToString(bytes, 4, 0))
    End Sub

    <Fact>
    Public Sub NumbersAndCharacterClasses()
        Assert.Equal("007", NumToStringWLZ(7, 3))
        ' Padding never truncates, so 12345 keeps all five digits with a width of 3.
        Assert.Equal("12345", NumToStringWLZ(12345, 3))
        Assert.True(IsNumricStr("0123456789"))
        Assert.False(IsNumricStr("-1"))
        Assert.False(IsNumricStr("1.5"))
        Assert.False(IsNumricStr(""))
        Assert.True("azAZ09".All(Function(c) ISAlphaNumric(AscW(c))))
        ' Each character sits just outside the 0-9, A-Z or a-z ranges.
        Assert.False("@[`{/:_ ".Any(Function(c) ISAlphaNumric(AscW(c))))
        Dim r As String = randomString(200)
        Assert.Equal(200, r.Length)
        Assert.True(r.All(Function(c) ISAlphaNumric(AscW(c))))
    End Sub

    <Fact>
    Public Sub FileNameAndXmlEscaping()
        Assert.Equal("a-b-c-dx", ConvertToFileName2("a:b\c/d""x"))
        Assert.True(IsAllowedFileNameCharacter("a|"))
        Assert.False(IsAllowedFileNameCharacter(""))
        Assert.False(IsAllowedFileNameCharacter("|"))
        Assert.Equal("a&#38;b&#60;c&#62;}~", ConvertToXML("a&b<c>}~"))
        ' Escaping twice turns "&" into "&#38;" and then escapes its "&", "#" and ";" again.
        Assert.Equal("&#38;&#35;38&#59;", ConvertToXML(ConvertToXML("&")))
    End Sub
End Class
