' Evaluates an option-code expression against a product's option list and reports whether the
' expression holds. The public entry point deals with the "0" and blank cases and then starts a
' recursive-descent parser at the lowest precedence. The parser shares the code string, a cursor
' and a one-character look-ahead through module fields, so only one evaluation may run at a time.
' Option names test list membership, "-" negates, "+" and parentheses group, ";" means AND, and
' "," means OR.
Imports System.Text.RegularExpressions

Friend Module OptionCodeProcessor

    Friend Const VALID_OPTION_CHARS As String = "0-9a-zA-Z"

    Private Const optCodeParsingExceptionMsg As String = "Error in option code string.  Invalid character at character {0} in option code string '{1}'"

    ''' <summary>
    ''' Higher precedence binds tighter, so ";" groups before ",": "a,b;c" is read as a OR (b AND
    ''' c).
    ''' </summary>
    Private Const ZERO_PRECEDENCE As Integer = 0
    Private Const COMMA_PRECEDENCE As Integer = 1
    Private Const SEMICOLON_PRECEDENCE As Integer = 2
    Private Const PLUS_MINUS_PRECEDENCE As Integer = 3

    Private optCode As String = ""
    Private lookAhead As String

    Private optCodeIndex As Integer = 0
    Private validOptionCharacters As Regex = New Regex("[" & VALID_OPTION_CHARS & "]", RegexOptions.Singleline)
    Private optionCodeRegex As Regex = New Regex("((" & "[" & VALID_OPTION_CHARS & "]" & "+)\s*)", RegexOptions.Singleline)
    Private productOptionsIList As IList(Of String)

    ''' <summary>
    ''' A trimmed "0" always passes. A blank code passes only when the product has no options.
    ''' </summary>
    Public Function DoesTestHaveValidOptionCode(ByRef productOptions As IList(Of String), ByVal optionCode As String) As Boolean

        Try
            If optionCode.Trim() = "0" Then
                Return True
            ElseIf optionCode.Trim() = "" Then
                If productOptions.Count = 0 Then
                    Return True
                Else
                    Return False
                End If
            End If

            optCode = optionCode
            optCodeIndex = 0
            productOptionsIList = productOptions
            Dim validFlag As New Boolean
            validFlag = DoesTestHaveValidOptionCodeExpression(ZERO_PRECEDENCE)

            ' Anything the parser left unread is an error, such as a stray ")" at the top level.
            ' The reported position counts from 1.
            If optCodeIndex < optCode.Length Then
                Throw New Exception(String.Format(optCodeParsingExceptionMsg, (optCodeIndex + 1), optCode))
            End If

            Return validFlag

        Catch e As Exception
            ' Parse errors are wrapped here as well, with the whole code string added to the
            ' message.
            Throw New Exception("Exception detected when determining whether test has a valid option code '" + optionCode + "'.", e)
        End Try

    End Function

    ''' <summary>
    ''' Reads one operand, then joins operators whose precedence is above currentPrecedence. It
    ''' returns on a weaker operator, on ")" or at the end, and leaves lookAhead on that token for
    ''' the caller.
    ''' </summary>
    Private Function DoesTestHaveValidOptionCodeExpression(ByVal currentPrecedence As Integer) As Boolean

        Do
            ' At the end of the string lookAhead is "". That matches no option character, so a
            ' trailing operator such as "a;" reaches Case Else and throws.
            lookAhead = If(optCodeIndex < optCode.Length, optCode.Chars(optCodeIndex), "")
            If lookAhead <> " " Then Exit Do
            optCodeIndex += 1
        Loop

        Dim validFlag As Boolean

        If validOptionCharacters.IsMatch(lookAhead) Then
            'We have a regular option name.
            Dim optionCodeMatch As Match = optionCodeRegex.Match(optCode, optCodeIndex)
            ' Group 1 takes in the trailing spaces, so the cursor skips them. Group 2 is only the
            ' name.
            optCodeIndex += optionCodeMatch.Groups(1).Length
            lookAhead = If(optCodeIndex < optCode.Length, optCode.Chars(optCodeIndex), "")

            Dim optionName As String = optionCodeMatch.Groups(2).Value
            validFlag = productOptionsIList.Contains(optionName)

        Else
            'We have an operator.
            Select Case lookAhead
                Case "-" 'Minus sign.
                    optCodeIndex += 1
                    ' Parsing at PLUS_MINUS_PRECEDENCE makes the minus apply only to the next
                    ' operand. In "-a;b" it negates a, and ";b" is then joined by this call's
                    ' loop.
                    validFlag = Not DoesTestHaveValidOptionCodeExpression(PLUS_MINUS_PRECEDENCE)
                Case "(" 'Left parentheses.
                    optCodeIndex += 1
                    validFlag = DoesTestHaveValidOptionCodeExpression(ZERO_PRECEDENCE)
                    ' The inner call stops on ")". Any other stop, such as the end of the string,
                    ' means the parenthesis is unbalanced.
                    If lookAhead = ")" Then
                        Do
                            optCodeIndex += 1
                            lookAhead = If(optCodeIndex < optCode.Length, optCode.Chars(optCodeIndex), "")
                        Loop While lookAhead = " "
                    Else
                        Throw New Exception(String.Format(optCodeParsingExceptionMsg, (optCodeIndex + 1), optCode))
                    End If
                Case "+" 'Plus sign.
                    optCodeIndex += 1
                    validFlag = DoesTestHaveValidOptionCodeExpression(PLUS_MINUS_PRECEDENCE)
                Case Else
                    Throw New Exception(String.Format(optCodeParsingExceptionMsg, (optCodeIndex + 1), optCode))
            End Select
        End If

        Do

            Select Case lookAhead
                Case ";"
                    If SEMICOLON_PRECEDENCE > currentPrecedence Then
                        optCodeIndex += 1
                        ' And and Or do not short-circuit, so the right side is always parsed and
                        ' the cursor always moves past it.
                        validFlag = validFlag And DoesTestHaveValidOptionCodeExpression(SEMICOLON_PRECEDENCE)
                    Else
                        Return validFlag
                    End If
                Case ","
                    If COMMA_PRECEDENCE > currentPrecedence Then
                        optCodeIndex += 1
                        validFlag = validFlag Or DoesTestHaveValidOptionCodeExpression(COMMA_PRECEDENCE)
                    Else
                        Return validFlag
                    End If
                Case ")", ""
                    Return validFlag
                Case Else
                    Throw New Exception(String.Format(optCodeParsingExceptionMsg, optCodeIndex + 1, optCode))
            End Select
        Loop
    End Function

End Module
