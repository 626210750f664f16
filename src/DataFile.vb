Imports System.IO

Public Class DataFile

    Private m_dblDataXMin As Double
    Private m_dblDataXMax As Double
    Private m_dblDataYMin As Double
    Private m_dblDataYMax As Double

    Private m_intDataColumns() As Integer

    Public Property DataXMin() As Double
        ' --------------------------------------------------------------------------------
        ' Purpose:  Minimum X-Coordinate in current Data-Selection
        ' Input:    none
        ' Output:   Double
        ' --------------------------------------------------------------------------------

        Get
            Return m_dblDataXMin
        End Get
        Set(Value As Double)
            m_dblDataXMin = Value
        End Set
    End Property

    Public Property DataXMax() As Double
        ' --------------------------------------------------------------------------------
        ' Purpose:  Maximum X-Coordinate in current Data-Selection
        ' Input:    none
        ' Output:   Double
        ' --------------------------------------------------------------------------------

        Get
            Return m_dblDataXMax
        End Get
        Set(Value As Double)
            m_dblDataXMax = Value
        End Set
    End Property

    Public Property DataYMin() As Double
        ' --------------------------------------------------------------------------------
        ' Purpose:  Minimum Y-Coordinate in current Data-Selection
        ' Input:    none
        ' Output:   Double
        ' --------------------------------------------------------------------------------

        Get
            Return m_dblDataYMin
        End Get
        Set(Value As Double)
            m_dblDataYMin = Value
        End Set
    End Property

    Public Property DataYMax() As Double
        ' --------------------------------------------------------------------------------
        ' Purpose:  Maximum Y-Coordinate in current Data-Selection
        ' Input:    none
        ' Output:   Double
        ' --------------------------------------------------------------------------------

        Get
            Return m_dblDataYMax
        End Get
        Set(Value As Double)
            m_dblDataYMax = Value
        End Set
    End Property

    Public Property DataColumns() As Integer()
        ' --------------------------------------------------------------------------------
        ' Purpose:  For every axis of the plot, the specification
        '           in which column of the data the parameter is at
        ' Input:    Integer
        ' Output:   none
        ' --------------------------------------------------------------------------------

        Get
            Return m_intDataColumns
        End Get
        Set(Value As Integer())
            m_intDataColumns = Value
        End Set
    End Property

    Friend Function GetDataFromDted1(strFile As String, intStep As Integer) As String(,)
        ' --------------------------------------------------------------------------------
        ' Purpose:  Reads Data from DTED Level 1-Files
        ' Input:    String: File Name
        '           Integer:Subsampling Step
        ' Output:   String(,):Datapoints as 2-dimensional string array
        ' --------------------------------------------------------------------------------

        Dim intHeight As Integer
        Dim dblXMin, dblYMin As Double
        Dim intLongInterval, intLatInterval As Integer
        Dim intNumOfLong, intNumOfLat As Integer

        Dim sngDegree, sngDistMin As Single
        Dim sngLong, sngLat As Single

        Dim strLongHemisphere, dblLatHemisphere As String

        Dim strData1(,) As String

        Dim fsFileStream As FileStream = Nothing
        Dim brBinaryReader As BinaryReader = Nothing

        Dim intZaehlerCol, intZaehlerLine, intStr As Integer

        Try

            fsFileStream = New FileStream(strFile, FileMode.Open, FileAccess.Read)
            brBinaryReader = New BinaryReader(fsFileStream)

            '--- Information in Header of DTED 1 -------------------------------------------

            Dim strHeader As String
            strHeader = New String(brBinaryReader.ReadChars(55))

            dblYMin = CDbl(Mid(strHeader, 5, 3))
            sngDegree = CSng(Mid(strHeader, 5, 3))
            dblLatHemisphere = Mid(strHeader, 12, 1)
            ' A "W" at position 12 or an "S" at position 20 makes that starting value negative.
            If dblLatHemisphere = "W" Then dblYMin = -dblYMin : sngDegree = -sngDegree

            dblXMin = CDbl(Mid(strHeader, 13, 3))
            sngDistMin = CSng(Mid(strHeader, 13, 3))
            strLongHemisphere = Mid(strHeader, 20, 1)
            If strLongHemisphere = "S" Then dblXMin = -dblXMin : sngDistMin = -sngDistMin

            ' A header field of 0030 gives 3, so each step adds 3/3600 of a degree.
            intLongInterval = CInt(CInt(Mid(strHeader, 21, 4)) / 10)
            intLatInterval = CInt(CInt(Mid(strHeader, 25, 4)) / 10)

            intNumOfLat = CShort(Mid(strHeader, 48, 4))
            intNumOfLong = CShort(Mid(strHeader, 52, 4))

            ' Each axis gets at least as many slots as its loop has values, because CInt(n / step)
            ' is never below the floor. For 1201 with step 2, CInt(600.5) = 600, plus 1 gives 601,
            ' which is exactly the loop count.
            ReDim strData1(3, (CInt(intNumOfLong / intStep) + 1) _
                           * (CInt(intNumOfLat / intStep) + 1))

            intZaehlerCol = 0

            For intZaehlerLine = 1 To intNumOfLat Step intStep

                ' For example, row 101 with an interval of 3 lies 100 * 3 / 3600 = 0.08333 degrees
                ' from the start.
                sngLat = sngDegree + (CSng(((intZaehlerLine - 1) * intLongInterval) _
                         / 3600))

                For intStr = 1 To intNumOfLong Step intStep

                    brBinaryReader.BaseStream.Position = 1022 + (intZaehlerLine * _
                                                         ((intNumOfLong + 6) * 2) + _
                                                         ((intStr - 1) * 2))

                    sngLong = sngDistMin + (CSng(((intStr - 1) * intLatInterval) _
                                / 3600))

                    ' Each height is two bytes, high byte first, in signed magnitude.
                    intHeight = brBinaryReader.ReadByte * 256 + brBinaryReader.ReadByte
                    If intHeight > 32767 Then intHeight = 32768 - intHeight
                    ' Heights below -418 are stored as 0.
                    If intHeight < -418 Then intHeight = 0

                    intZaehlerCol = intZaehlerCol + 1

                    ' A format string without a culture uses the current culture, so the decimal
                    ' separator follows the system settings.
                    strData1(1, intZaehlerCol) = sngLat.ToString("###0.00000")
                    strData1(2, intZaehlerCol) = sngLong.ToString("###0.00000")
                    strData1(3, intZaehlerCol) = intHeight.ToString

                    If intZaehlerLine = 1 Then
                        ' Here DataX holds latitude and DataY holds longitude, whereas the text
                        ' reader puts the -180..180 column in X.
                        m_dblDataXMin = sngLat
                        m_dblDataXMax = sngLat
                        m_dblDataYMin = sngLong
                        m_dblDataYMax = sngLong
                    Else
                        m_dblDataXMin = Math.Min(m_dblDataXMin, sngLat)
                        m_dblDataXMax = Math.Max(m_dblDataXMax, sngLat)
                        m_dblDataYMin = Math.Min(m_dblDataYMin, sngLong)
                        m_dblDataYMax = Math.Max(m_dblDataYMax, sngLong)
                    End If

                Next intStr

            Next intZaehlerLine

            ' ReDim Preserve can only resize the last dimension, which is why points run along the
            ' second index. Index 0 of both dimensions stays unused.
            ReDim Preserve strData1(3, intZaehlerCol)
            ReDim DataColumns(3)
            ' Result columns 1 to 3 are latitude, longitude and height, and index 0 stays unused.
            DataColumns(1) = 1 : DataColumns(2) = 2 : DataColumns(3) = 3

        Catch ex As Exception
            ' Any exception, including the CInt overflow from a step of 0, yields a 1x1 array. The
            ' extent fields may still hold values from the partial read.
            ReDim strData1(0, 0)

        Finally
            If Not IsNothing(brBinaryReader) Then brBinaryReader.Close()
            If Not IsNothing(fsFileStream) Then fsFileStream.Close()

        End Try

        Return strData1

    End Function

    Friend Function GetDataFromText(strFile As String, strExtension As String) As String(,)
        ' --------------------------------------------------------------------------------
        ' Purpose:  To read data from ASCII-files
        ' Input:    String: File Name
        '           String: File Extension
        ' Output:   String(,):Datapoints as 2-dimensional string array
        ' --------------------------------------------------------------------------------

        Dim intLineNumber, intColumnNumber, intColumns, intPoints, intRows As Integer
        Dim intHeaderlines As Integer = 0
        Dim intDatapoints As Integer = 0
        Dim intRowCounter As Integer
        Dim intZaehler As Integer
        Dim dblX, dblY As Double
        Dim blHeader As Boolean
        Dim blColumnFound As Boolean
        Dim intMaxPointsPerColumn As Integer = 0
        Dim intCompatiblePoints As Integer
        Dim sngCheckValue As Single
        Dim arrLine() As String
        Dim strLine As String
        Dim strStringSelect As String
        Dim strData1(,) As String
        Dim fsFileStream As FileStream = Nothing
        Dim srStreamReader As StreamReader = Nothing

        Try

            ' --- reads BLN file ------------------------------------------------------
            If strExtension = ".BLN" Then

                intHeaderlines = 1
                intColumns = 2
                intMaxPointsPerColumn = 2
                strStringSelect = " "
                blHeader = False
                ReDim DataColumns(2)
                DataColumns(1) = 1 : DataColumns(2) = 2

            Else

                ' --- First run: determine whether there are headers in data, and ---------
                ' ---            how long the longest row is, i. e. how many -------------
                ' ---            parameters (columns) there are --------------------------

                fsFileStream = New FileStream(strFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                srStreamReader = New StreamReader(fsFileStream)

                ' The first pass stops at the first row with at least two numeric fields. Every
                ' earlier row, blank lines included, counts as a header line.
                Do While srStreamReader.Peek() <> -1

                    strLine = srStreamReader.ReadLine()
                    arrLine = GetArray(strLine)

                    intCompatiblePoints = 0
                    For intColumnNumber = 0 To UBound(arrLine)
                        If IsNumeric(arrLine(intColumnNumber)) Then
                            intCompatiblePoints += 1
                        End If
                    Next intColumnNumber

                    ' --- There are headers ------------------------------
                    If intCompatiblePoints < 2 Then

                        intHeaderlines += 1
                        blHeader = True

                    Else

                        ' The column count comes from that one row alone.
                        intColumns = UBound(arrLine) + 1

                        ' The preference is tab, then comma, then space, the same as in GetArray.
                        If InStr(strLine, vbTab, CompareMethod.Binary) > 0 Then
                            strStringSelect = vbTab
                        ElseIf InStr(strLine, ",", CompareMethod.Binary) > 0 Then
                            strStringSelect = ","
                        Else
                            strStringSelect = " "
                        End If

                        For intColumnNumber = 0 To UBound(arrLine)

                            ' Axes are assigned left to right among numeric fields. The first
                            ' value in -180..180 becomes axis 1 and the next value in -90..90
                            ' becomes axis 2. Further columns become axes 3 and 4 only if the row
                            ' has more than 2 or 3 fields. "12.5,48.1,300" gives columns 1, 2 and
                            ' 3.
                            If IsNumeric(arrLine(intColumnNumber)) And intMaxPointsPerColumn < 4 Then
                                sngCheckValue = CSng(arrLine(intColumnNumber))
                                blColumnFound = False

                                If intMaxPointsPerColumn = 0 And sngCheckValue >= -180 And _
                                   sngCheckValue <= 180 Then
                                    blColumnFound = True
                                ElseIf intMaxPointsPerColumn = 1 And sngCheckValue >= -90 And _
                                       sngCheckValue <= 90 Then
                                    blColumnFound = True
                                ElseIf intMaxPointsPerColumn = 2 And intColumns > 2 Then
                                    blColumnFound = True
                                ElseIf intMaxPointsPerColumn = 3 And intColumns > 3 Then
                                    blColumnFound = True
                                End If

                                If blColumnFound Then
                                    intMaxPointsPerColumn += 1
                                    ' Index 0 of DataColumns stays unused, and the stored values
                                    ' are 1-based column numbers.
                                    ReDim Preserve DataColumns(intMaxPointsPerColumn)
                                    DataColumns(intMaxPointsPerColumn) = intColumnNumber + 1
                                End If

                            End If

                        Next intColumnNumber

                        ' The row estimate is file bytes divided by the first data line's length,
                        ' plus 10 percent. A 100000-byte file with 40-character lines gives 2750
                        ' rows.
                        intPoints = CInt((fsFileStream.Length / strLine.Length) * 1.1)
                        Exit Do

                    End If
                Loop

                srStreamReader.Close()
                fsFileStream.Close()

            End If

            ' --- Second run: Read Data -----------------------------------------------
            ReDim strData1(intColumns, intPoints)
            ' FileShare.ReadWrite lets the file be read while another process has it open for
            ' writing.
            fsFileStream = New FileStream(strFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            srStreamReader = New StreamReader(fsFileStream)

            ' --- When Datapoints' Values or Header of a *.BLN-File 
            ' --- consist of Numbers, it is not checked if Header line is
            ' --- really from the *.BLN file (inadequacy) -------------------------------

            Do While srStreamReader.Peek() <> -1

                intLineNumber += 1
                ' The delimiter is fixed from the first pass and passed explicitly.
                arrLine = GetArray(srStreamReader.ReadLine, strStringSelect)

                ' --- Test, ob der erste Datensatz die header selbst sind (typisch bln) --
                ' A first line with fewer fields than the data rows, such as a title, is no header.
                If blHeader And intLineNumber = 1 And intHeaderlines > 0 And UBound(arrLine) + 1 >= intColumns Then
                    For intZaehler = 1 To intColumns
                        strData1(intZaehler, 0) = arrLine(intZaehler - 1).Trim
                    Next intZaehler
                End If

                ' Only rows past the leading header lines with exactly intColumns fields are kept.
                ' Any other row is silently dropped.
                If intLineNumber > intHeaderlines And UBound(arrLine) + 1 = intColumns Then

                    ' --- The <> 0 - datapoint should not be influenced by values like  
                    ' --- 'N'or 'W' in the header of a bln-file ---------------------------

                    intDatapoints = intDatapoints + 1

                    ' Past the estimate, each extra point costs a ReDim Preserve, which copies the
                    ' whole array.
                    If intDatapoints > intPoints Then
                        ReDim Preserve strData1(intColumns, intDatapoints)
                    End If

                    For intZaehler = 1 To intColumns
                        strData1(intZaehler, intDatapoints) = arrLine(intZaehler - 1).Trim
                    Next intZaehler

                    If intColumns > 1 And intMaxPointsPerColumn > 1 Then

                        ' The extent is tracked only when both axes 1 and 2 were detected. X comes
                        ' from axis 1 and Y from axis 2, and the column numbers are 1-based.
                        intRowCounter = DataColumns(1) - 1
                        intRows = DataColumns(2) - 1

                        If IsNumeric(arrLine(intRowCounter)) And _
                           IsNumeric(arrLine(intRows)) Then

                            dblX = CDbl(arrLine(intRowCounter))
                            dblY = CDbl(arrLine(intRows))

                            If intDatapoints = 1 Then

                                m_dblDataXMin = dblX
                                m_dblDataXMax = dblX
                                m_dblDataYMin = dblY
                                m_dblDataYMax = dblY

                            Else

                                m_dblDataXMin = Math.Min(m_dblDataXMin, dblX)
                                m_dblDataXMax = Math.Max(m_dblDataXMax, dblX)
                                m_dblDataYMin = Math.Min(m_dblDataYMin, dblY)
                                m_dblDataYMax = Math.Max(m_dblDataYMax, dblY)

                            End If

                        End If

                    End If

                End If

            Loop

            ' --- Resize AsciiArray strData1(,) -----------------------------------------
            ReDim Preserve strData1(intColumns, intDatapoints)

        Catch ex As Exception
            ' Any read or parse failure returns a 1x1 array instead of throwing.
            ReDim strData1(0, 0)

        Finally
            If Not IsNothing(srStreamReader) Then srStreamReader.Close()
            If Not IsNothing(fsFileStream) Then fsFileStream.Close()
        End Try

        Return strData1

    End Function

    Private Function GetArrayOld(strLine As String, _
                              Optional strDelimiter As String = "") As String()
        ' --------------------------------------------------------------------------------
        ' Purpose:  Reads Data from Line
        ' Input:    String: Line
        '           Delimiter, optional
        ' Output:   String():Array-Elements
        ' --------------------------------------------------------------------------------

        strLine = strLine.Trim

        ' Every run of spaces shrinks to one, even when the delimiter turns out to be tab or
        ' comma.
        While strLine Like "*  *"
            strLine = Replace(strLine, "  ", " ")
        End While

        If strDelimiter = "" Then
            If InStr(strLine, vbTab, CompareMethod.Binary) > 0 Then
                strDelimiter = vbTab
            ElseIf InStr(strLine, ",", CompareMethod.Binary) > 0 Then
                strDelimiter = ","
            Else
                strDelimiter = " "
            End If
        End If

        Return Split(strLine, strDelimiter, , CompareMethod.Binary)

    End Function

    ''' <summary>
    ''' An explicit delimiter uses only its first character. Only a space delimiter, given or
    ''' guessed, trims the line and collapses runs of spaces.
    ''' </summary>
    Public Function GetArray(strLine As String, Optional strDelimiter As String = "") As String()
        ' --------------------------------------------------------------------------------
        ' Purpose:  Reads Line and bring data into an array
        '           Taking quotes into account
        ' Input:    String: Line
        '           Delimiter, optional, default = ""
        ' Output:   String()
        ' --------------------------------------------------------------------------------
        Dim charSeparator As Char
        Dim charQuote As Char
        Dim intExtractStart As Integer = 0
        ' start therefore at the beginning of the line
        Dim intExtractEnd As Integer
        Dim intPosition As Integer
        Dim intArrayIndex As Integer
        Dim i As Integer
        charSeparator = ","c
        ' set the quote character
        charQuote = """"c
        intArrayIndex = 0
        ' preset temporary result array to predictable size (compatible with vb Split function)
        Dim Temp(0) As String
        ' depending on the content of delimiter parameter, define the separator character
        ' instead, it could be defined by the call to the method passing the separator character in parameter 2
        If strDelimiter = "" Then
            ' if the separator actually not given, then try to guess what it is
            If strLine.IndexOf(vbTab) >= 0 Then
                charSeparator = ControlChars.Tab
            ElseIf strLine.IndexOf(",") >= 0 Then
                charSeparator = ","c
            Else
                ' default is space if nothing found
                charSeparator = " "c
            End If
        Else
            ' delimiter given as parameter. Set the separator to the first character
            charSeparator = CChar(strDelimiter)
        End If
        If charSeparator = " "c Then
            ' if separator is set to space, then remove embedded doublespace
            strLine = strLine.Trim
            ' This happens for a guessed or a given space: "1   2" splits into "1" and "2".
            While strLine Like "*  *"
                strLine = Replace(strLine, "  ", " ")
            End While
        End If
        ' start by extracting the easy case
        If strLine.IndexOf(charQuote) < 0 Then
            ' no quote at all, simple split on the separator character
            Temp = strLine.Split(charSeparator)
        Else
            ' starting now the quote problematic, really
            While True
                ' scan the line for the next comma to define an extraction
                intPosition = strLine.IndexOf(charSeparator, intExtractStart)
                ' With no separator left, the remainder, quotes included, becomes the last field.
                If intPosition < 0 Then
                    ' last comma not found = last word
                    ReDim Preserve Temp(intArrayIndex)
                    Temp(intArrayIndex) = strLine
                    ' store the remaining word in last array position and quit
                    Exit While
                End If
                ' scan the line for the next quote 
                intExtractEnd = strLine.IndexOf(charQuote, intExtractStart)
                ' quote found ?
                If intExtractEnd < 0 Then
                    ' no quote; set the quote position after the end of the line
                    intExtractEnd = strLine.Length
                End If
                ' A quote before the separator is skipped up to its closing quote, and scanning
                ' resumes after it without storing, so a separator inside quotes never splits.
                ' a,"b,c",d gives a / b,c / d. An unmatched quote makes the rest of the line one
                ' field.
                If intPosition < intExtractEnd Then
                    ' comma found before quote (or no quote), so it's a normal word
                    ReDim Preserve Temp(intArrayIndex)
                    Temp(intArrayIndex) = strLine.Substring(0, intPosition)
                    ' store the new word in the array
                    intArrayIndex += 1
                    strLine = strLine.Substring(intPosition + 1)
                    ' shorten the line by the stored word and the comma
                    intExtractStart = 0
                    ' start the new scan at the beginning of the new line
                Else
                    ' quote found before comma, so it's a e.g. "aa,bb" case
                    intExtractEnd = strLine.IndexOf(charQuote, intExtractEnd + 1)
                    ' locate the next quote, to find where this word ends
                    If intExtractEnd < 0 Then
                        ' next quote not found; weird !! but, hey ... 
                        intExtractEnd = strLine.Length - 1
                    End If
                    ' put the next scan after this word
                    intExtractStart = intExtractEnd + 1
                End If
            End While
            ' all the words extracted, so now remove the quotes if any
            For i = 0 To UBound(Temp)
                ' Every quote character is removed, so a doubled quote inside a value leaves
                ' nothing behind.
                If Temp(i) <> "" Then
                    ' value can be quoted or not (mixed values in CSVs is rare but possible)
                    Temp(i) = Replace(Temp(i), """", "")
                End If
            Next
        End If
        ' return the extracted array
        Return Temp
    End Function

End Class
