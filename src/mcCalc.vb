Imports System.Globalization

''' <summary>
''' Evaluates an arithmetic expression: decimal numbers (with exponent forms such as 1E-05),
''' + - * / and ^, parentheses and unary minus, with the usual precedence. Malformed input throws.
''' </summary>
Public Class mcCalc
    ''' <summary>
    ''' m_intPos is the read position in m_strExpression, shared by every Parse function; each one
    ''' consumes characters by advancing it.
    ''' </summary>
    Private m_strExpression As String
    Private m_intPos As Integer

    Public Function evaluate(ByVal strExpression As String) As Double
        ' Only spaces are stripped, so "1 2" reads as 12; a Nothing expression throws here.
        m_strExpression = strExpression.Replace(" ", "")
        m_intPos = 0
        Dim dblResult As Double = ParseSum()
        ' Anything left unread, as in "2)", is text the grammar could not place.
        If m_intPos < m_strExpression.Length Then Throw New FormatException("Unexpected '" & m_strExpression.Substring(m_intPos) & "' in equation.")
        Return dblResult
    End Function

    Private Function Peek() As Char
        If m_intPos < m_strExpression.Length Then Return m_strExpression(m_intPos)
        ' NullChar at the end matches no operator case, which ends each parsing loop.
        Return ControlChars.NullChar
    End Function

    Private Function ParseSum() As Double
        Dim dblValue As Double = ParseProduct()
        Do
            Select Case Peek()
                ' Looping instead of recursing keeps + and - left-associative: 8-3-2 gives 3.
                Case "+"c : m_intPos += 1 : dblValue += ParseProduct()
                Case "-"c : m_intPos += 1 : dblValue -= ParseProduct()
                Case Else : Return dblValue
            End Select
        Loop
    End Function

    Private Function ParseProduct() As Double
        Dim dblValue As Double = ParseUnary()
        Do
            Select Case Peek()
                Case "*"c : m_intPos += 1 : dblValue *= ParseUnary()
                ' Dividing by zero gives an infinity or NaN rather than an exception.
                Case "/"c : m_intPos += 1 : dblValue /= ParseUnary()
                Case Else : Return dblValue
            End Select
        Loop
    End Function

    ''' <summary>Unary minus binds looser than ^, so -2^2 is -4.</summary>
    Private Function ParseUnary() As Double
        If Peek() = "-"c Then m_intPos += 1 : Return -ParseUnary()
        If Peek() = "+"c Then m_intPos += 1 : Return ParseUnary()
        Dim dblValue As Double = ParsePrimary()
        If Peek() = "^"c Then
            m_intPos += 1
            ' Recursing into ParseUnary makes ^ right-associative and lets the exponent carry a
            ' sign: 2^3^2 is 512, 2^-1 is 0.5.
            Return Math.Pow(dblValue, ParseUnary())
        End If
        Return dblValue
    End Function

    Private Function ParsePrimary() As Double
        If Peek() = "("c Then
            m_intPos += 1
            Dim dblValue As Double = ParseSum()
            If Peek() <> ")"c Then Throw New FormatException("Missing ')' in equation.")
            m_intPos += 1
            Return dblValue
        End If
        ' The separator follows the current culture; where it is a comma, "1.5" stops at the point
        ' and evaluate throws.
        Dim strSeparator As String = NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        Dim intStart As Integer = m_intPos
        While Char.IsDigit(Peek()) Or strSeparator.IndexOf(Peek()) >= 0
            m_intPos += 1
            ' An upper-case E after a consumed character starts an exponent, and its sign is
            ' consumed too, so 1E-05 is not read as 1E minus 5.
            If Peek() = "E"c Then
                m_intPos += 1
                If Peek() = "+"c Or Peek() = "-"c Then m_intPos += 1
            End If
        End While
        ' When no digit was read, as for "*2", the substring is empty and Double.Parse throws a
        ' FormatException.
        Return Double.Parse(m_strExpression.Substring(intStart, m_intPos - intStart), NumberStyles.Float, CultureInfo.CurrentCulture)
    End Function
End Class
