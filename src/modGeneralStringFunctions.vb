''' <summary>
''' Helpers for padding numbers, splitting file paths into volume, directory, name and extension,
''' trimming and cleaning text, turning raw byte buffers into printable strings, classifying ASCII
''' codes, making random alphanumeric strings, and preparing text for file names or XML. The module
''' holds no fields, so each function works only on its arguments, mostly with the 1-based VB string
''' functions. A few build on one another: RemoveBracketedText ends with RemoveDuplicateSpaces and
''' RemoveTrailingSpace, randomString filters through ISAlphaNumric, ConvertToFileName2 through
''' IsAllowedFileNameCharacter, and IsNumricStr through IsNumric. The path helpers treat both "\"
''' and "/" as separators, except RemoveTrailingSlash, which removes only "\".
''' </summary>
Module modGeneralStringFunctions

    ''' <summary>
    ''' Pads the decimal form of val on the left with zeros up to leadingZ characters, and returns
    ''' longer numbers whole without cutting them. For example, 42 with leadingZ 5 gives "00042",
    ''' and 123456 with 3 gives "123456".
    ''' </summary>
    Public Function NumToStringWLZ(ByVal val As Long, ByVal leadingZ As Integer) As String
        Dim tstr As String

        tstr = val

        If Len(tstr) < leadingZ Then
            NumToStringWLZ = StrDup(leadingZ - Len(tstr), "0") & tstr
        Else
            NumToStringWLZ = tstr
        End If
    End Function

    ''' <summary>
    ''' Removes everything from the last dot on, wherever that dot sits, so "a.b.txt" gives "a.b"
    ''' and ".txt" gives "". A name with no dot comes back unchanged.
    ''' </summary>
    Public Function StripExtension(ByVal fileName As String) As String
        'Get the extension
        Dim i As Long
        If InStr(1, fileName, ".") <> 0 Then
            i = Len(fileName)
            ' The InStr check above guarantees a dot, so this backward scan stops at the last one
            ' and i stays at least 1.
            Do Until i < 1
                If Mid(fileName, i, 1) = "." Then Exit Do
                i = i - 1
            Loop
            StripExtension = Left(fileName, i - 1)
        Else
            StripExtension = fileName
        End If
    End Function

    Public Function GetExtension(ByVal fileName As String) As String
        'Get the extension
        Dim i As Long
        If InStr(1, fileName, ".") <> 0 Then
            i = Len(fileName)
            Do Until i < 1
                If Mid(fileName, i, 1) = "." Then Exit Do
                i = i - 1
            Loop
            ' Len - i counts the characters after the dot at position i. For "a.b.txt" (length 7,
            ' last dot at 4) that is the last 3, "txt", without the dot. A name with no dot is
            ' returned whole rather than as "".
            GetExtension = Right(fileName, Len(fileName) - i)
        Else
            GetExtension = fileName
        End If
    End Function

    ''' <summary>
    ''' Either slash counts as already present, and an empty string becomes a lone separator.
    ''' </summary>
    Public Function TrailingSlash(ByVal MyString As String) As String
        'This function ensures that 'MyString' has the platform's directory
        'separator ("\" on Windows, "/" elsewhere) appended to the end of it.
        'This is useful when manipulating file names.
        '<-----Example (on Windows)---->
        '               Dim FileName As string
        '               FileName = TrailingSlash("C:\MyDocs")
        '               'FileName will contain "C:\MyDocs\"
        '               FileName = FileName & "Project.vsd"
        If Right(MyString, 1) <> "\" And Right(MyString, 1) <> "/" Then MyString = MyString & IO.Path.DirectorySeparatorChar
        'If last char is not a slash then add the separator
        TrailingSlash = MyString
        'Return the string
    End Function

    ''' <summary>
    ''' Removes one trailing backslash only, leaving a trailing "/" in place. An empty string comes
    ''' back unchanged.
    ''' </summary>
    Public Function RemoveTrailingSlash(ByVal MyString As String) As String
        If Right(MyString, 1) = "\" Then
            RemoveTrailingSlash = Left(MyString, Len(MyString) - 1)
        Else
            RemoveTrailingSlash = MyString
        End If
    End Function
    ''' <summary>
    ''' Cuts at the first null character, so everything after it is dropped even if it is not null.
    ''' The Integer position serves as the If condition, where nonzero means found.
    ''' </summary>
    Public Function TrimNull(ByVal MyString As String) As String
        'Removes extra characters inserted by certain API calls
        Dim i As Integer
        i = InStr(MyString, Chr(0))
        If i Then
            TrimNull = Left(MyString, i - 1)
        Else
            TrimNull = MyString
        End If
    End Function
    Public Function TrimSpaces(ByVal MyString As String) As String
        'This function is a way of cutting off extra spaces that are
        'attached to the end of strings. It searches MyString from the end
        'for a character other than a "space" and cuts off everything after it.
        '<------Example----->
        '                   Dim MyString As String
        '                   MyString = TrimSpaces("From where?     ")
        '                   ... results in MyString = "From where?" and not
        '                       "From where?     "

        Dim i As Long

        ' Only the space character is trimmed, not tabs. An empty or all-space string leaves i at
        ' 0 and gives "".
        i = Len(MyString)
        Do Until i < 1
            If Mid(MyString, i, 1) <> " " Then Exit Do
            i = i - 1
        Loop
        TrimSpaces = Left(MyString, i)
    End Function

    Public Function RemoveBracketedText(ByVal str As String) As String
        'Removes all text within parenthesis, including the parenthesis.
        'For example, this function turns "The Avengers Program (1961)" into
        '"The Avengers Program"

        Dim tstr As String
        Dim i As Long
        Dim j As Long

        tstr = str

        i = 1
        Do Until i = 0
            RemoveBracketedText = tstr
            ' Each search restarts at the position of the last removed "(", because everything
            ' before it is kept as is. Once tstr has been cut shorter than i, InStr returns 0 and
            ' the loop ends.
            i = InStr(CType(i, Int32), tstr, "(")
            If i = 0 Then Exit Do
            ' The closing bracket is the first ")" after the opening one, and without one
            ' everything from "(" to the end is dropped. For example, "a(b)c(d)" becomes "ac(d)"
            ' and then "ac".
            j = InStr(CType(i, Int32), tstr, ")")
            If j = 0 Then
                tstr = Left(tstr, i - 1)
            Else
                tstr = Left(tstr, i - 1) & Right(tstr, Len(tstr) - j)
            End If
        Loop

        ' Cutting out a bracketed span can leave two spaces together or a space at the end.
        ' Collapsing the runs first means removing one trailing space clears the end.
        str = RemoveDuplicateSpaces(tstr)
        RemoveBracketedText = RemoveTrailingSpace(str)
    End Function

    Public Function RemoveDuplicateSpaces(ByVal str As String) As String
        Dim tstr As String
        Dim i As Long

        tstr = str

        i = 1
        Do Until i = 0
            i = InStr(1, tstr, "  ")
            If i = 0 Then Exit Do
            ' Keeps text from position i+1 on, which deletes one space of the pair. Repeating
            ' until no pair is left turns any run into a single space, so "a    b" becomes "a b".
            ' Tabs are not touched.
            tstr = Left(tstr, i - 1) & Right(tstr, Len(tstr) - i)
        Loop

        Return tstr
    End Function

    ''' <summary>
    ''' Removes at most one space from the end, so "ab  " gives "ab ".
    ''' </summary>
    Public Function RemoveTrailingSpace(ByVal str As String) As String
        If Right(str, 1) = " " Then
            RemoveTrailingSpace = Left(str, Len(str) - 1)
        Else
            RemoveTrailingSpace = str
        End If
    End Function

    Public Function RemoveLeadingJunk(ByVal str As String) As String
        ' Drops leading characters with codes below 32, such as tab, CR and LF, but keeps leading
        ' spaces. AndAlso keeps Asc from being called on an empty string, and an all-control
        ' string returns "".
        Do While Len(str) > 0 AndAlso Asc(Left(str, 1)) < 32
            str = Right(str, str.Length - 1)
        Loop
        Return str
    End Function

    ''' <summary>
    ''' Scans back to the last "\" or "/". Its 1-based position equals the 0-based index of the next
    ''' character, so "C:\dvd\a.vob" (last slash at 7) gives "a.vob". With no slash, i ends at 0 and
    ''' the whole path is returned, and a trailing slash gives "".
    ''' </summary>
    Public Function GetFilenameFromPathFile(ByVal Path As String) As String
        If Path Is Nothing Then Return ""
        Dim i As Integer
        i = Len(Path)
        Do While i >= 1
            If Mid(Path, i, 1) = "\" Or Mid(Path, i, 1) = "/" Then Exit Do
            i -= 1
        Loop
        GetFilenameFromPathFile = Path.Substring(i, Len(Path) - i)
    End Function

    Public Function GetPathFromPathFile(ByVal Path As String) As String
        If Path Is Nothing Then Return ""
        Dim i As Integer
        i = Len(Path)
        Do While i >= 1
            If Mid(Path, i, 1) = "\" Or Mid(Path, i, 1) = "/" Then Exit Do
            i -= 1
        Loop
        ' The first i - 1 characters are what comes before the last slash, without the slash, so
        ' "C:\dvd\a.vob" gives "C:\dvd". Math.Max turns the no-slash case and a slash at position
        ' 1 into "".
        GetPathFromPathFile = Path.Substring(0, Math.Max(i - 1, 0))
    End Function

    Public Function GetVolumeFromPathFile(ByVal Path As String) As String
        If Path Is Nothing Then Return ""
        Dim i As Integer

        ' When there is no slash, the For loop ends with i at Len(Path) + 1, which the check below
        ' turns into a zero-length result.
        For i = 1 To Len(Path)
            If Mid(Path, i, 1) = "\" Or Mid(Path, i, 1) = "/" Then Exit For
        Next
        ' The first slash is kept, so "C:\dvd\a.vob" gives "C:\" and a bare file name gives "".
        GetVolumeFromPathFile = Path.Substring(0, If(i > Len(Path), 0, i))
    End Function

    ''' <summary>
    ''' Maps each byte to one character, so string positions match byte offsets. Bytes 32 to 127
    ''' become their ASCII character, and all other bytes, zero included, become spaces. An empty
    ''' array gives "".
    ''' </summary>
    Public Function ConvertByteArrayToString(ByVal ByteArray() As Byte) As String
        Dim str As String
        Dim i As Long
        str = ""
        For i = LBound(ByteArray) To UBound(ByteArray)
            If ByteArray(i) > 31 And ByteArray(i) < 128 Then
                str = str & Chr(ByteArray(i))
            Else
                str = str & " "
            End If
        Next i
        ConvertByteArrayToString = str
    End Function

    ''' <summary>
    ''' Uses the same mapping, except that a zero byte ends the string and is not added. Other
    ''' non-printable bytes still become spaces.
    ''' </summary>
    Public Function ConvertByteArrayNullTermToString(ByVal ByteArray() As Byte) As String
        Dim str As String
        Dim i As Long
        str = ""
        For i = LBound(ByteArray) To UBound(ByteArray)
            If ByteArray(i) > 31 And ByteArray(i) < 128 Then
                str = str & Chr(ByteArray(i))
            Else
                If ByteArray(i) = 0 Then Exit For Else str = str & " "
            End If
        Next i
        ConvertByteArrayNullTermToString = str
    End Function

    Public Function ConvertByteArrayBlockToString(ByVal ByteArray() As Byte, ByVal Index As Long, ByVal Length As Long) As String
        Dim str As String
        Dim i As Long
        str = ""
        ' Index must be within the array. An Index beyond UBound gives an empty string, not an
        ' error, and a block running past the end stops at the last byte.
        If UBound(ByteArray) >= Index Then
            ' Clamps Length so the block ends at UBound. With UBound 9, Index 8 and Length 5,
            ' Length becomes 2 and only bytes 8 and 9 are read. A Length of 0 runs no iterations
            ' and gives "".
            If UBound(ByteArray) < Index + Length - 1 Then Length = UBound(ByteArray) - Index + 1
            For i = Index To Index + Length - 1
                If ByteArray(i) > 31 And ByteArray(i) < 128 Then
                    str = str & Chr(ByteArray(i))
                Else
                    str = str & " "
                End If
            Next i
            ConvertByteArrayBlockToString = str
        Else
            ConvertByteArrayBlockToString = ""
        End If
    End Function

    ''' <summary>
    ''' Tests for the ASCII codes of "A" to "Z". IsAlphaL and IsNumric below do the same for "a" to
    ''' "z" and "0" to "9".
    ''' </summary>
    Public Function IsAlphaU(ByVal Cvalue As Integer) As Boolean
        If Cvalue > 64 And Cvalue < 91 Then
            IsAlphaU = True
        Else
            IsAlphaU = False
        End If
    End Function

    Public Function IsAlphaL(ByVal Cvalue As Integer) As Boolean
        If Cvalue > 96 And Cvalue < 123 Then
            IsAlphaL = True
        Else
            IsAlphaL = False
        End If
    End Function

    Public Function IsNumric(ByVal Cvalue As Integer) As Boolean
        If Cvalue > 47 And Cvalue < 58 Then
            IsNumric = True
        Else
            IsNumric = False
        End If
    End Function

    ''' <summary>
    ''' Returns True only for a non-empty string made wholly of the digits 0 to 9, so signs, decimal
    ''' points and spaces give False. Nothing compares equal to "" and also gives False.
    ''' </summary>
    Public Function IsNumricStr(ByVal str As String) As Boolean
        Dim i As Integer
        IsNumricStr = True
        If str <> "" Then
            For i = 0 To Len(str) - 1
                If Not IsNumric(Asc(str.Substring(i, 1))) Then
                    IsNumricStr = False
                    Exit For
                End If
            Next i
        Else
            IsNumricStr = False
        End If

    End Function

    Public Function ISAlphaNumric(ByVal Cvalue As Integer) As Boolean
        If IsAlphaU(Cvalue) Or IsAlphaL(Cvalue) Or IsNumric(Cvalue) Then
            ISAlphaNumric = True
        Else
            ISAlphaNumric = False
        End If
    End Function

    ''' <summary>
    ''' Accepts codes 32 to 46, the space and the punctuation up to the period, so "/" (47) falls
    ''' outside.
    ''' </summary>
    Public Function ISAllowedChr(ByVal Cvalue As Integer) As Boolean
        If Cvalue > 31 And Cvalue < 47 Then
            ISAllowedChr = True
        Else
            ISAllowedChr = False
        End If
    End Function

    Public Function randomString(ByVal size As Long) As String
        Dim tstr As String
        Dim passvalue As Integer
        Dim i As Long

        tstr = ""
        Using rng As System.Security.Cryptography.RandomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create()
            Dim buffer(0) As Byte

            i = 0
            Do
                rng.GetBytes(buffer)
                ' Mod 128 maps both halves of the byte range evenly onto 0 to 127, and any byte
                ' that is not a letter or digit is redrawn. Each of the 62 alphanumeric characters
                ' is therefore equally likely at every position.
                passvalue = buffer(0) Mod 128
                If ISAlphaNumric(passvalue) Then
                    tstr = tstr & Chr(passvalue)
                    i = i + 1
                    If i >= size Then Exit Do
                End If
            Loop
        End Using
        randomString = tstr
    End Function

    Public Function RemoveDoubleSlash(ByVal str As String) As String
        ' Acts only when ":\\" starts at position 2, as in "C:\\dvd". Left keeps "C:\" and Right
        ' skips the fourth character, giving "C:\dvd", so only that first doubled slash is
        ' removed.
        If InStr(1, str, ":\\") = 2 Then
            RemoveDoubleSlash = Left$(str, 3) & Right$(str, Len(str) - 4)
        Else
            RemoveDoubleSlash = str
        End If
    End Function

    ''' <summary>
    ''' Looks only at the first character of mchar. An empty string is rejected, as are the
    ''' characters listed below.
    ''' </summary>
    Public Function IsAllowedFileNameCharacter(ByVal mchar As String) As Boolean
        IsAllowedFileNameCharacter = True
        If mchar = "" Then IsAllowedFileNameCharacter = False
        Select Case Left(mchar, 1)
            Case "\", "/", ":", "*", "?", """", "<", ">", "|" : IsAllowedFileNameCharacter = False
        End Select
    End Function

    Public Function ConvertToFileName(ByVal fileName As String) As String
        ' Returns fileName unchanged, without the replacement that ConvertToFileName2 does.
        ConvertToFileName = fileName
        Exit Function
    End Function

    Public Function ConvertToFileName2(ByVal fileName As String) As String
        'Converts a passed file name to a valid file name string.
        Dim i As Integer
        Dim fnsTemp As String

        fnsTemp = ""
        For i = 1 To Len(fileName)
            If IsAllowedFileNameCharacter(Mid(fileName, i, 1)) Then
                fnsTemp = fnsTemp & Mid(fileName, i, 1)
            ElseIf Asc(Mid(fileName, i, 1)) <> 34 Then
                fnsTemp = fnsTemp & "-"
            End If
        Next
        ConvertToFileName2 = fnsTemp
    End Function

    Public Function ConvertToXML(ByVal str As String) As String
        Dim i As Integer
        Dim tempStr As String

        tempStr = ""

        For i = 1 To Len(str)
            ' Each listed character becomes a decimal character reference numbered by its ASCII
            ' code, and everything else, including letters, digits and spaces, is copied
            ' unchanged. For example, "R&D <1>" gives "R&#38;D &#60;1&#62;".
            Select Case Mid(str, i, 1)
                Case "!" : tempStr &= "&#33;"
                Case """" : tempStr &= "&#34;"
                Case "#" : tempStr &= "&#35;"
                Case "$" : tempStr &= "&#36;"
                Case "%" : tempStr &= "&#37;"
                Case "&" : tempStr &= "&#38;"
                Case "'" : tempStr &= "&#39;"
                Case "(" : tempStr &= "&#40;"
                Case ")" : tempStr &= "&#41;"
                Case "*" : tempStr &= "&#42;"
                Case "+" : tempStr &= "&#43;"
                Case "," : tempStr &= "&#44;"
                Case "-" : tempStr &= "&#45;"
                Case "." : tempStr &= "&#46;"
                Case "/" : tempStr &= "&#47;"
                Case ":" : tempStr &= "&#58;"
                Case ";" : tempStr &= "&#59;"
                Case "<" : tempStr &= "&#60;"
                Case "=" : tempStr &= "&#61;"
                Case ">" : tempStr &= "&#62;"
                Case "?" : tempStr &= "&#63;"
                Case "@" : tempStr &= "&#64;"
                Case "[" : tempStr &= "&#91;"
                Case "\" : tempStr &= "&#92;"
                Case "]" : tempStr &= "&#93;"
                Case "^" : tempStr &= "&#94;"
                Case "_" : tempStr &= "&#95;"
                Case "`" : tempStr &= "&#96;"
                Case "{" : tempStr &= "&#123;"
                Case "|" : tempStr &= "&#124;"
                Case Chr(163) : tempStr &= "&#163;"
                Case Chr(172) : tempStr &= "&#172;"
                Case Else : tempStr &= Mid(str, i, 1)
            End Select
        Next
        ConvertToXML = tempStr
    End Function

    Public Function StripToXML(ByVal str As String) As String
        Dim i As Integer

        StripToXML = ""
        For i = 0 To Len(str) - 1
            ' Asc reads the first character of Substring(i), which is the character at index i.
            ' Tab and codes above 31 are kept, while other control characters such as CR, LF and
            ' null are dropped, so line breaks disappear.
            If Asc(str.Substring(i)) > 31 Or Asc(str.Substring(i)) = 9 Then StripToXML &= str.Substring(i, 1)
        Next i
    End Function

End Module
