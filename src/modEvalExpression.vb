' Evaluates bracketed macro expressions over numbered variables and writes results back into those
' variables. ParseExp turns text into the shared parallel arrays ExpOp, ExpVal, ExpNull and ExpLp,
' reading #n values through GetValue as it goes. Evaluate then reduces those arrays in place,
' innermost bracket group first and one precedence level at a time. DoCalc drives both over a
' whole line, splitting it into successive expressions and '#n=expr' assignments. Variables are
' addressed by number range: a local block, ComVar, SysVar, or a growable extended list, while
' NamedVars maps names onto numbers. Because the token arrays are module state and Evaluate
' consumes them, each ParseExp must be followed by its own Evaluate or ExtractExpressionValue
' before the next parse.
Option Explicit On

Imports System.Math

Module modEvalExpression

    ''' <summary>
    ''' The index is the variable number itself: ComVar is read for 100–999 and SysVar for
    ''' 1000–5399, so their lower slots go unused.
    ''' </summary>
    Public ComVar(1000) As String, SysVar(5400) As String
    ''' <summary>
    ''' Parallel arrays for variables numbered 5400 and up; slot 0 is unused, and an upper bound of
    ''' 0 means the list is empty.
    ''' </summary>
    Public XSysVarNum() As Integer, XSysVarVal() As String
    ''' <summary>
    ''' Numbers above this behave differently by caller: an error in DoCalc and Evaluate, "" from
    ''' GetVariable, 0 from GetValue, and ignored by SetVariable.
    ''' </summary>
    Public Const MAXVarNum As Integer = 99999
    ''' <summary>
    ''' Name-to-number table searched case-insensitively from index 1; slot 0 is unused.
    ''' </summary>
    Public NamedVars() As NVarType
    ''' <summary>
    ''' Chooses whether variables 1–99 come from Fixp.LocVar or from Subs(pLvl).LocVar, in every
    ''' reader and writer here.
    ''' </summary>
    Private FixActive As Boolean = False

    ''' <summary>
    ''' Token kinds, one slot per token: 1 value, 2 '[', 3 ']', 11–25 functions, 29 indirect '#[' or
    ''' '##', 31–35 and 41–44 arithmetic and bitwise operators, 51–56 comparisons. Evaluate picks
    ''' precedence from these ranges.
    ''' </summary>
    Private ExpOp(100) As Integer
    ''' <summary>
    ''' Per-token value, empty-variable flag and start position in the source text. With ExpOp,
    ''' these 101 slots bound how many tokens one expression can have.
    ''' </summary>
    Private ExpVal(100) As Double, ExpNull(100) As Boolean, ExpLp(100) As Integer
    ''' <summary>
    ''' NumOps counts tokens and LastOp is NumOps - 1; Evaluate shrinks both as it collapses tokens.
    ''' pLvl picks the Subs entry for local variables.
    ''' </summary>
    Private NumOps As Integer, LastOp As Integer, pLvl As Integer = 0
    ''' <summary>
    ''' Set by ParseExp when ATN or ATAN appears, so Evaluate rewrites the token list for the
    ''' two-operand ATAN form only when needed.
    ''' </summary>
    Private ATANPresent As Boolean

    Private Const AlphaString As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Private Const VarNameSring As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ_0123456789"
    ''' <summary>
    ''' Format pattern passed to RegionalFormat. Read as a .NET custom numeric format, it keeps at
    ''' least one and at most 15 decimals, so 5 becomes 5.0 and 2.25 stays 2.25.
    ''' </summary>
    Private Const lvf As String = "##############0.0##############"

    ''' <summary>
    ''' Trig functions take and return degrees, so operands are scaled by this and results by
    ''' Rad2Deg.
    ''' </summary>
    Const Deg2Rad As Double = PI / 180
    Const Rad2Deg As Double = 180 / PI

    ''' <summary>
    ''' Codes returned by ParseExp, Evaluate and DoCalc. 14, 16 and 17 are not members, but
    ''' GetMsgString still has messages for them.
    ''' </summary>
    Public Enum ExpErr
        Expression_Sytax_Error = 1
        Grouping_Mismatch = 2
        Missing_Operator = 3
        Invalid_Variable_Number = 4
        Sqr_Operand_Is_Negative = 5
        LN_Operand_Is_Negative = 6
        Division_by_Zero = 7
        MOD_Division_by_Zero = 8
        Invalid_Character = 9
        Invalid_Character_in_Expression = 10
        Cannot_Assign_Variable_0 = 11
        Expected_Variable_Number = 12
        Expected_Expression = 13
        ATAN_Format_Error = 15
        Operand_Out_Of_Range = 18
    End Enum

    ''' <summary>
    ''' True when any character falls outside digits, signs and decimal points. So '12.5' and '-3'
    ''' give False, '#1' and '2*3' give True, and an empty string gives False.
    ''' </summary>
    Public Function IsExpression(ByVal xStr As String) As Boolean
        Dim n As Integer, FC As String
        For n = 1 To Len(xStr)
            FC = Mid(xStr, n, 1)
            If InStr(1, "0123456789-+." & dpChar, FC) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns 0 with the last result text in strResult, or an error code with its message. Each
    ''' pass parses from Lp until ParseExp stops; if it stops at '=', the pass is rewound and
    ''' treated as an assignment. For '#1=5 #2=#1+1', #1 is first read and discarded, then set to 5
    ''' (formatted with lvf). Parsing stops at the second '#', and the next pass sets #2 to 6.
    ''' </summary>
    Public Function DoCalc(ByVal ExpCalc As String, ByRef strResult As String) As Integer
        Dim ExpFlag As Boolean, dblResult As Double
        Dim VarNum As Integer
        Dim Lp As Integer, ExpStart As Integer, NewValue As String, ExpText As String, FC As String
        Dim ErrNum As Integer
        ' Runtime exceptions end here with the exception's number and description, for example
        ' more tokens than the 101-slot arrays hold.
        On Error GoTo TheError
        Dim LastResult As String = ""
        ' Uppercasing lets keywords and named variables match in any case.
        Lp = 1 : ExpStart = 1 : ExpText = UCase(ExpCalc)
        If Len(ExpText) = 0 Then strResult = "" : Return 0
MoreExps:
        ExpStart = Lp
        If Lp <= Len(ExpText) Then
            ErrNum = ParseExp(ExpText, Lp)
            ' Evaluate runs only on a clean parse; ErrNum then carries any evaluation error to the
            ' check below.
            If ErrNum = 0 Then dblResult = Evaluate(ExpFlag, ErrNum)
        Else
            strResult = LastResult : Return 0
        End If
        If ErrNum > 0 Then strResult = GetMsgString(ErrNum) : Return ErrNum
        ' ParseExp consumed nothing, so the character at Lp starts no token; without this check
        ' the loop would never advance.
        If Lp = ExpStart Then strResult = "Invalid character in expression" : Return ExpErr.Invalid_Character_in_Expression
        ' An expression whose value is an empty variable reports '<empty>' rather than 0.
        If ExpFlag Then LastResult = "<empty>" Else LastResult = RegionalFormat(dblResult, lvf)
        ' Only an '=' right after an expression makes that expression an assignment target;
        ' anything else starts the next expression.
        If Lp > Len(ExpText) OrElse Mid(ExpText, Lp, 1) <> "=" Then GoTo MoreExps
        ' Rewind so the target is parsed again as a variable number, not as the value just read
        ' from it.
        Lp = ExpStart
        If Mid(ExpText, Lp, 1) <> "#" Then strResult = "Expected variable number" : Return ExpErr.Expected_Variable_Number
        Lp += 1
        FC = Mid(ExpText, Lp, 1)
        ' The number may be a literal, a bracketed expression or another variable, as in #[#1+1]=0
        ' or ##1=0.
        If InStr(1, "0123456789[#", FC) = 0 Then strResult = "Invalid variable number" : Return ExpErr.Invalid_Variable_Number
        ' The number expression ends at the '=', which ParseExp leaves unconsumed.
        ErrNum = ParseExp(ExpText, Lp) : If ErrNum = 0 Then VarNum = Evaluate(ExpFlag, ErrNum) Else strResult = GetMsgString(ErrNum) : Return ErrNum
        ' An empty variable used as the number, for example ##1 with #1 empty, counts as #0.
        If ExpFlag Then strResult = "Cannot assign variable #0" : Return ExpErr.Cannot_Assign_Variable_0
        ' Lp is on the '=', so nothing after it means no value was given.
        If Lp >= Len(ExpText) Then strResult = "Expected new variable value" : Return ExpErr.Expected_Expression
        Lp += 1
        ErrNum = ParseExp(ExpText, Lp)
        If ErrNum = 0 Then
            NewValue = RegionalFormat(Evaluate(ExpFlag, ErrNum), lvf)
            If ErrNum > 0 Then strResult = GetMsgString(ErrNum) : Return ErrNum
        Else
            strResult = GetMsgString(ErrNum) : Return ErrNum
        End If
        ' Assigning an empty expression stores "", so the variable reads back as empty.
        If ExpFlag Then NewValue = ""
        ' Same ranges as GetVariable; 0, negative numbers and numbers past MAXVarNum fall to the
        ' error branch.
        If VarNum > 0 And VarNum < 100 Then
            If FixActive Then
                Fixp.LocVar(VarNum) = NewValue
            Else
                Subs(pLvl).LocVar(VarNum) = NewValue
            End If
        ElseIf VarNum > 99 And VarNum < 1000 Then
            ComVar(VarNum) = NewValue
        ElseIf VarNum >= 1000 And VarNum < 5400 Then
            SysVar(VarNum) = NewValue
        ElseIf VarNum >= 5400 And VarNum <= MAXVarNum Then
            SetExtendedSysVar(VarNum, NewValue)
        Else
            strResult = "Invalid variable number" : Return ExpErr.Invalid_Variable_Number
        End If
        LastResult = NewValue : If ExpFlag Then LastResult = "<empty>"
        ' More text after the value, such as a following '#2=...', is parsed as another
        ' expression.
        If Lp <= Len(ExpText) Then GoTo MoreExps
        strResult = LastResult
        Return 0
TheError:
        strResult = Err.Description
        Return Err.Number
    End Function

    ''' <summary>
    ''' Tokenizes text from Lp into the Exp arrays and returns 0 or an ExpErr code. Lp is left on
    ''' the first character not used, and ExpStr holds the consumed text. Literals and #n reads
    ''' become value tokens at once, and each function gets a '[' token of its own. Parsing ends
    ''' without error at '=', at a '#' or '[' that follows a value, or at any other character it
    ''' does not know.
    ''' </summary>
    Public Function ParseExp(ByVal iString As String, ByRef Lp As Integer, Optional ByRef ExpStr As String = "") As Integer
        Dim IsNull As Boolean, FC1 As String
        Dim OpCode As Integer, OpenParenCount As Integer, ClosedParenCount As Integer, OpCode1 As Integer
        Dim FC As String, FC2 As String, LdLp As Integer, ErrCode As Integer
        ErrCode = 0
        FC1 = ""
        ' Resetting NumOps and ATANPresent here is what discards the previous token list.
        NumOps = 0 : OpCode = -1 : LdLp = Lp : ExpStr = "" : ATANPresent = False
        If iString = "" Then Return 0
        iString = UCase(iString)
        If Mid(iString, Lp, 1) = "=" Then Lp += 1
Alpha_Exp_:
        ' Alpha_Exp_ opens a new token slot; jumping to Alpha_Exp instead reuses the current slot,
        ' as after whitespace.
        OpCode += 1
        ExpNull(OpCode) = False
Alpha_Exp: ExpLp(OpCode) = Lp
        If Lp > Len(iString) Then GoTo Done
        FC = Mid(iString, Lp, 1)
        ' Control characters and spaces are skipped without creating a token.
        If AscW(FC) < 33 Then Lp += 1 : GoTo Alpha_Exp
        ' A number literal; GetValue moves Lp past its digits and its one decimal point.
        If InStr(1, "0123456789." & dpChar, FC) <> 0 Then ExpOp(OpCode) = 1 : ExpVal(OpCode) = GetValue(iString, Lp, IsNull) : GoTo Alpha_Exp_
        FC2 = "1"
        Select Case FC
            ' A '[' straight after a value ends the expression, so '5[1]' parses only '5' and
            ' leaves Lp on the '['.
            Case "[" : If OpCode > 0 Then If ExpOp(OpCode - 1) = 1 Then GoTo Done
                ExpOp(OpCode) = 2 : ExpVal(OpCode) = 0 : Lp += 1 : OpenParenCount += 1 : GoTo Alpha_Exp_
            Case "]" : ExpOp(OpCode) = 3 : ExpVal(OpCode) = 0 : Lp += 1 : ClosedParenCount += 1
                ' Too many ']' fail here at once; unclosed '[' are caught only at Done.
                If ClosedParenCount > OpenParenCount Then ErrCode = ExpErr.Grouping_Mismatch : GoTo ParseExit Else GoTo Alpha_Exp_
            ' A leading sign becomes a binary operator with an inserted 0 on its left, so '-5' is
            ' tokenized as 0 - 5. The 0 shares the sign's ExpLp, which ExtractExpressionValue uses
            ' to spot this negation.
            Case "+" : OpCode1 = 41 : If OpCode = 0 Then ExpOp(OpCode) = 1 : ExpVal(OpCode) = 0 : ExpLp(OpCode) = Lp : OpCode += 1 : GoTo DoneOperator
                Select Case ExpOp(OpCode - 1)
                    ' After '[', MOD, AND, OR or XOR the same 0 is inserted, so '[-2]' becomes [0
                    ' - 2].
                    Case 2, 34, 35, 43, 44 : ExpOp(OpCode) = 1 : ExpVal(OpCode) = 0 : ExpLp(OpCode) = Lp : OpCode += 1 : GoTo DoneOperator
                End Select
                ' Comparisons (51–56) also get the inserted 0, so '1 EQ -1' compares 1 with 0 - 1.
                If ExpOp(OpCode - 1) > 50 Then ExpOp(OpCode) = 1 : ExpVal(OpCode) = 0 : ExpLp(OpCode) = Lp : OpCode += 1 : GoTo DoneOperator
                ' After ^, *, /, + or - the sign is folded into the following literal or #n read.
                ' So '5--3' is 5 - (-3) = 8, and '2*-3' is 2 * (-3).
                If ExpOp(OpCode - 1) > 3 Then ExpOp(OpCode) = 1 : ExpVal(OpCode) = GetValue(iString, Lp, IsNull) : GoTo Alpha_Exp_
                ' After a value or ']' the sign is an ordinary binary operator.
                GoTo DoneOperator
            Case "-" : OpCode1 = 42 : If OpCode = 0 Then ExpOp(OpCode) = 1 : ExpVal(OpCode) = 0 : ExpLp(OpCode) = Lp : OpCode += 1 : GoTo DoneOperator
                Select Case ExpOp(OpCode - 1)
                    Case 2, 34, 35, 43, 44 : ExpOp(OpCode) = 1 : ExpVal(OpCode) = 0 : ExpLp(OpCode) = Lp : OpCode += 1 : GoTo DoneOperator
                End Select
                If ExpOp(OpCode - 1) > 50 Then ExpOp(OpCode) = 1 : ExpVal(OpCode) = 0 : ExpLp(OpCode) = Lp : OpCode += 1 : GoTo DoneOperator
                If ExpOp(OpCode - 1) > 3 Then ExpOp(OpCode) = 1 : ExpVal(OpCode) = GetValue(iString, Lp, IsNull) : GoTo Alpha_Exp_
                GoTo DoneOperator
            Case "*" : OpCode1 = 32 : GoTo DoneOperator
            Case "/" : OpCode1 = 33 : GoTo DoneOperator
            Case "^" : OpCode1 = 31 : GoTo DoneOperator
            ' The word is read over letters, digits and underscores. FC1Lp scans ahead without
            ' moving Lp; DoneOperator and DoneOperator2 later advance Lp by the word's length.
            Case Else : FC2 = "" : Dim FC1Lp As Integer = Lp
                If InStr(AlphaString, FC, CompareMethod.Binary) Then
                    While FC1Lp <= iString.Length
                        FC = iString.Substring(FC1Lp - 1, 1)
                        If InStr(VarNameSring, FC, CompareMethod.Binary) Then
                            FC2 &= FC : FC1Lp += 1
                        Else
                            Exit While
                        End If
                    End While
                    ' Matching is on the whole word, so 'ORX' is not OR; such words fall through
                    ' to the named-variable check.
                    Select Case FC2
                        Case "OR" : OpCode1 = 43 : GoTo DoneOperator
                        Case "XOR" : OpCode1 = 44 : GoTo DoneOperator
                        Case "MOD" : OpCode1 = 34 : GoTo DoneOperator
                        Case "AND" : OpCode1 = 35 : GoTo DoneOperator
                        Case "EQ" : OpCode1 = 51 : GoTo DoneOperator
                        Case "NE" : OpCode1 = 52 : GoTo DoneOperator
                        Case "LT" : OpCode1 = 53 : GoTo DoneOperator
                        Case "LE" : OpCode1 = 54 : GoTo DoneOperator
                        Case "GT" : OpCode1 = 55 : GoTo DoneOperator
                        Case "GE" : OpCode1 = 56 : GoTo DoneOperator
                        ' Functions go to DoneOperator2, which requires '[' directly after the
                        ' name.
                        Case "LN" : OpCode1 = 23 : GoTo DoneOperator2
                        Case "ATN" : OpCode1 = 14 : ATANPresent = True : GoTo DoneOperator2
                        Case "ATAN" : OpCode1 = 14 : ATANPresent = True : GoTo DoneOperator2
                        Case "ACOS" : OpCode1 = 15 : GoTo DoneOperator2
                        Case "ASIN" : OpCode1 = 25 : GoTo DoneOperator2
                        Case "SQR" : OpCode1 = 16 : GoTo DoneOperator2
                        Case "SQRT" : OpCode1 = 16 : GoTo DoneOperator2
                        Case "SIN" : OpCode1 = 11 : GoTo DoneOperator2
                        Case "COS" : OpCode1 = 12 : GoTo DoneOperator2
                        Case "TAN" : OpCode1 = 13 : GoTo DoneOperator2
                        Case "ABS" : OpCode1 = 17 : GoTo DoneOperator2
                        Case "BIN" : OpCode1 = 18 : GoTo DoneOperator2
                        Case "BCD" : OpCode1 = 19 : GoTo DoneOperator2
                        Case "RND" : OpCode1 = 20 : GoTo DoneOperator2
                        Case "FIX" : OpCode1 = 21 : GoTo DoneOperator2
                        Case "FUP" : OpCode1 = 22 : GoTo DoneOperator2
                        Case "EXP" : OpCode1 = 24 : GoTo DoneOperator2
                        Case "ROUND" : OpCode1 = 20 : GoTo DoneOperator2 ' treat ROUND as RND
                    End Select
                    ' A registered name reads its numbered variable through GetVariable. ExpNull
                    ' stays False, so an empty named variable reads as 0 rather than as empty.
                    If IsNamedVariable(FC2) Then
                        ExpVal(OpCode) = Val(GetVariable(GetNamedVariableNumber(FC2)))
                        ExpOp(OpCode) = 1
                        Lp += FC2.Length
                        GoTo Alpha_Exp_
                    End If
                    ' Any other word is a syntax error.
                    ErrCode = ExpErr.Expression_Sytax_Error : GoTo ParseExit
                Else
                    If FC = "#" Then
                        ' A '#' after a value or ']' starts a new expression; this is how DoCalc
                        ' separates '#1=5 #2=6'.
                        If OpCode > 0 AndAlso (ExpOp(OpCode - 1) = 3 Or ExpOp(OpCode - 1) = 1) Then GoTo Done
                        If Lp < Len(iString) Then
                            FC1 = Mid(iString, Lp + 1, 1)
                            If FC1 >= "0" And FC1 <= "9" Then
                                ' A '#' followed by a digit is read now. The token gets the
                                ' variable's value and is marked null when the variable is empty.
                                ExpVal(OpCode) = GetValue(iString, Lp, ExpNull(OpCode))
                                ExpOp(OpCode) = 1 : GoTo Alpha_Exp_
                            Else
                                If FC1 = "[" Or FC1 = "#" Then
                                    ' A '#[' or '##' becomes indirect-read token 29, and Lp moves
                                    ' only past the '#'. The bracket or inner read is tokenized
                                    ' next, and Evaluate then looks up the variable whose number
                                    ' that value gives.
                                    ExpOp(OpCode) = 29 : ExpVal(OpCode) = 0 : Lp += 1 : GoTo Alpha_Exp_
                                End If
                            End If
                        End If
                    Else
                        ' Any other character ends the expression without error, leaving Lp on it.
                        GoTo Done
                    End If
                    ' Reached for a '#' at the end of the text, or a '#' before anything but a
                    ' digit, '[' or '#'.
                    ErrCode = ExpErr.Expression_Sytax_Error : GoTo ParseExit
                End If
        End Select
DoneOperator:
        ' Binary operators fill the current slot and advance Lp by the word's length.
        ' Single-character symbols advance by one, since FC2 was set to '1' for them.
        ExpLp(OpCode) = Lp : Lp += FC2.Length
        ExpOp(OpCode) = OpCode1 : ExpVal(OpCode) = 0
        GoTo Alpha_Exp_
' The function token is followed by a '[' token counted as opened here, so the source '[' after
' the name is consumed rather than tokenized again.
DoneOperator2: ExpOp(OpCode) = OpCode1 : Lp += FC2.Length : OpCode += 1 : ExpOp(OpCode) = 2
        ExpLp(OpCode) = Lp : OpenParenCount += 1
        ' No '[' right after a function name is a syntax error, for example 'SIN 30' or 'SIN' at
        ' the end of the text.
        If Lp <= iString.Length AndAlso iString.Substring(Lp - 1, 1) = "[" Then Lp += 1 : GoTo Alpha_Exp_
        ErrCode = ExpErr.Expression_Sytax_Error : GoTo ParseExit
Done:
        ' OpCode is one past the last filled slot, so it equals the token count.
        NumOps = OpCode : LastOp = OpCode - 1
        If OpenParenCount <> ClosedParenCount Then ErrCode = ExpErr.Grouping_Mismatch
ParseExit:
        ' Reached on success and on error alike, so ExpStr covers what was consumed up to any
        ' failure.
        ExpStr = Mid(iString, LdLp, Lp - LdLp)
        Return ErrCode
    End Function

    ''' <summary>
    ''' Reduces the token list from ParseExp to one value, setting IsNull when that value came from
    ''' an empty variable. Each outer pass takes the innermost group and applies four levels in
    ''' turn, each left to right: functions; then ^ * / MOD AND; then + - OR XOR; then comparisons.
    ''' It then folds the group's single value into the '[' slot. Because ^ shares a level with *,
    ''' '2*3^2' gives (2*3)^2 = 36.
    ''' </summary>
    Public Function Evaluate(ByRef IsNull As Boolean, ByRef errCode As Integer) As Double
        Dim v1 As Double, v2 As Double, n1 As Integer, Lo As Integer, n2 As Integer
        Dim b1 As Integer, s2 As Integer, sLoc As String
        Dim IsNull1 As Boolean, RightNull As Boolean, AtanOp As Integer, IsNull2 As Boolean
        errCode = 0
        IsNull = False : IsNull2 = False
        Evaluate = 0 : IsNull2 = False
        ' No tokens, as after empty text, evaluates to 0 and not to empty.
        If NumOps = 0 Then Evaluate = 0 : Exit Function
        ' With the ATAN preference flag on, ATAN[a]/[b] is first rewritten to ATAN[[a]/[b]]. The
        ' division then happens inside ATAN's group, where case 33 can classify the signs of a and
        ' b.
        If ATANPresent And PREFS.FanucATAN Then
            If Not CheckATANFormat() Then errCode = ExpErr.ATAN_Format_Error : Return 0
            ' CheckATANFormat added tokens, so LastOp must be recomputed from NumOps.
            LastOp = NumOps - 1
        End If
        Do
            If errCode > 0 Then Return 0
            ' Loop exit: a single value token is the result, carrying its empty flag.
            If NumOps = 1 And ExpOp(0) = 1 Then IsNull = ExpNull(0) : Evaluate = ExpVal(0) : Exit Function
            Lo = 1
            Do
                ' b1 ends one past the last '[' before the first ']', and s2 one before that ']',
                ' bounding the innermost group. With no brackets, they span the whole list.
                b1 = 0
                s2 = LastOp
                For n1 = 0 To LastOp
                    If ExpOp(n1) = 2 Then b1 = n1 + 1
                    If ExpOp(n1) = 3 Then s2 = n1 - 1 : Exit For
                Next

' Restarted after every collapse, because shifting the arrays moves the tokens under n1. v1 tracks
' the token to the left of the one being scanned.
oAgain:
                v1 = 0
                For n1 = b1 To s2
                    ' Lo picks the level by opcode range: 1 functions and indirect reads, 2 ^ * /
                    ' MOD AND, 3 + - OR XOR, 4 comparisons.
                    If (Lo = 1 And (ExpOp(n1) > 10 And ExpOp(n1) < 30)) Or
                                 (Lo = 2 And (ExpOp(n1) > 30 And ExpOp(n1) < 40)) Or
                                 (Lo = 3 And (ExpOp(n1) > 40 And ExpOp(n1) < 50)) Or
                                 (Lo = 4 And (ExpOp(n1) > 50 And ExpOp(n1) < 60)) Then
                        ' v2 is the token after the operator and RightNull its empty flag. IsNull2
                        ' is reset so that only an indirect read can mark the result empty.
                        RightNull = ExpNull(n1 + 1) : v2 = ExpVal(n1 + 1) : IsNull2 = False
                        Select Case ExpOp(n1)
                            ' Angles are in degrees, so SIN[30] gives about 0.5.
                            Case 11 : Evaluate = Sin(v2 * Deg2Rad)
                            Case 12 : Evaluate = Cos(v2 * Deg2Rad)
                            Case 13 : Evaluate = Tan(v2 * Deg2Rad)
                            Case 14 ' atn, atan
                                ' Without the preference flag, ATAN returns -90 to 90 degrees.
                                Evaluate = Atan(v2) * Rad2Deg
                                If PREFS.FanucATAN Then
                                    '   Fanuc modifications to the ArcTangent function
                                    Select Case AtanOp
                                        Case 0 : Evaluate = 0
                                        Case 1 : Evaluate = Atan(Abs(v2)) * Rad2Deg
                                        Case 2 : Evaluate = 90
                                        Case 3 : Evaluate = 180 - Atan(Abs(v2)) * Rad2Deg
                                        Case 4 : Evaluate = 180
                                        Case 5 : Evaluate = Atan(Abs(v2)) * Rad2Deg + 180
                                        Case 6 : Evaluate = 270
                                        Case 7 : Evaluate = 360 - Atan(Abs(v2)) * Rad2Deg
                                    End Select
                                End If
                            Case 15
                                ' Exact 1 and -1 are handled apart because the formula divides by
                                ' Sqrt(1 - v2²), which is 0 there.
                                If v2 = 1 Then
                                    Evaluate = 0
                                ElseIf v2 = -1 Then
                                    Evaluate = 180
                                ElseIf v2 < -1 Or v2 > 1 Then
                                    errCode = ExpErr.Operand_Out_Of_Range : Return 0
                                Else
                                    ' Arccosine built from arctangent: v2 = 0 gives Atan(0) + 90 =
                                    ' 90.
                                    Evaluate = Atan(-v2 / Math.Sqrt(-v2 * v2 + 1)) * Rad2Deg + 90
                                End If
                            Case 25
                                If v2 = 1 Then
                                    Evaluate = 90
                                ElseIf v2 = -1 Then
                                    Evaluate = -90
                                ElseIf v2 < -1 Or v2 > 1 Then
                                    errCode = ExpErr.Operand_Out_Of_Range : Return 0
                                Else
                                    ' Arcsine built from arctangent: v2 = 0.5 gives Atan(0.5 /
                                    ' 0.866), about 30.
                                    Evaluate = Atan(v2 / Math.Sqrt(-v2 * v2 + 1)) * Rad2Deg
                                End If
                            Case 16 : If v2 < 0 Then errCode = ExpErr.Sqr_Operand_Is_Negative : Return 0 Else Evaluate = Math.Sqrt(v2)
                            Case 17 : Evaluate = Math.Abs(v2)
                            ' Reads the 8-digit hex text of v2 as a decimal number: 25 gives
                            ' '00000019', then 19.
                            Case 18 : Evaluate = Val(Base10To16(v2, 8))
                            ' The reverse: the decimal digits of v2 are read as hex, so 19 gives
                            ' 25.
                            Case 19 : Evaluate = Base16To10(Trim(Str(v2)))
                            ' Math.Round without a mode rounds halves to even, so 2.5 gives 2 and
                            ' 3.5 gives 4.
                            Case 20 : Evaluate = Math.Round(v2)
                            ' Truncates toward zero: -2.7 gives -2.
                            Case 21 : Evaluate = Fix(v2)
                            ' Rounds away from zero: 2.1 gives 3, and -2.1 gives Int(-2.1) = -3.
                            ' Whole numbers are unchanged.
                            Case 22
                                If v2 > 0 Then
                                    Evaluate = v2 : If v2 > Fix(v2) Then Evaluate = Fix(v2 + 1)
                                Else
                                    Evaluate = Int(v2)
                                End If
                            Case 23 : If v2 < 0 Then errCode = ExpErr.LN_Operand_Is_Negative : Return 0 Else Evaluate = Math.Log(v2)
                            Case 24 : Evaluate = Math.Exp(v2)

                            Case 29
                                ' Indirect read: the whole part of the value's absolute value is
                                ' the variable number, so ##1 with #1 = 105.7 reads #105.
                                If ExpOp(n1 + 1) = 1 Then
                                    v2 = Fix(Math.Abs(v2))
                                    If v2 = 0 Then
                                        sLoc = ""
                                    ElseIf v2 > 0 And v2 < 100 Then
                                        If FixActive Then
                                            sLoc = Fixp.LocVar(v2)
                                        Else
                                            sLoc = Subs(pLvl).LocVar(v2)
                                        End If
                                    ElseIf v2 >= 100 And v2 < 1000 Then
                                        sLoc = ComVar(v2)
                                    ElseIf v2 >= 1000 And v2 < 5400 Then
                                        sLoc = SysVar(v2)
                                    ElseIf v2 >= 5400 And v2 <= MAXVarNum Then
                                        sLoc = GetExtendedSysVar(v2)
                                    Else
                                        errCode = ExpErr.Invalid_Variable_Number : Return 0
                                    End If
                                    ' An empty variable marks the result empty; this is the only
                                    ' place IsNull2 is set.
                                    If sLoc = "" Then IsNull2 = True
                                    Evaluate = Val(sLoc)
                                Else
                                    ' The next token is not yet a value, so the 29 is treated as
                                    ' an operand and scanning continues.
                                    IsNull1 = ExpNull(n1) : v1 = ExpVal(n1) : Continue For
                                End If
                            Case 31 : Evaluate = v1 ^ v2
                            Case 32 : Evaluate = v1 * v2
                            Case 33
                                ' With the preference flag on, a division written as '[ value /
                                ' value ]' right after an ATAN token is ATAN's two-operand form.
                                ' It picks AtanOp from the signs of numerator v1 and denominator
                                ' v2 instead of failing on a zero denominator.
                                If ATANPresent And PREFS.FanucATAN Then
                                    If n1 > 2 Then
                                        If ExpOp(n1 - 3) = 14 And ExpOp(n1 - 2) = 2 And ExpOp(n1 - 1) = 1 And ExpOp(n1 + 1) = 1 And ExpOp(n1 + 2) = 3 Then
                                            ' Both zero give no direction, which is a format
                                            ' error.
                                            If v1 = 0 And v2 = 0 Then errCode = ExpErr.ATAN_Format_Error : Return 0
                                            If v1 = 0 And v2 > 0 Then
                                                AtanOp = 0 : Evaluate = 0
                                            ElseIf v1 > 0 And v2 > 0 Then
                                                AtanOp = 1 : Evaluate = v1 / v2
                                            ElseIf v1 > 0 And v2 = 0 Then
                                                AtanOp = 2 : Evaluate = 0
                                            ElseIf v1 > 0 And v2 < 0 Then
                                                AtanOp = 3 : Evaluate = v1 / v2
                                            ElseIf v1 = 0 And v2 < 0 Then
                                                AtanOp = 4 : Evaluate = 0
                                            ElseIf v1 < 0 And v2 < 0 Then
                                                AtanOp = 5 : Evaluate = v1 / v2
                                            ElseIf v1 < 0 And v2 = 0 Then
                                                AtanOp = 6 : Evaluate = 0
                                            ElseIf v1 < 0 And v2 > 0 Then
                                                AtanOp = 7 : Evaluate = v1 / v2
                                            End If
                                        Else
                                            If v2 = 0 Then errCode = ExpErr.Division_by_Zero : Return 0
                                            Evaluate = v1 / v2
                                        End If
                                    Else
                                        If v2 = 0 Then errCode = ExpErr.Division_by_Zero : Return 0
                                        Evaluate = v1 / v2
                                    End If
                                Else
                                    If v2 = 0 Then errCode = ExpErr.Division_by_Zero : Return 0
                                    Evaluate = v1 / v2
                                End If

                            ' Mod on Doubles keeps the fraction and the sign of v1: 7.5 MOD 2
                            ' gives 1.5, and -7 MOD 2 gives -1.
                            Case 34 : If v2 = 0 Then errCode = ExpErr.MOD_Division_by_Zero : Return 0 Else Evaluate = v1 Mod v2
                            ' Bitwise operators round both sides to Long first: 6 AND 3 gives 2, 6
                            ' OR 3 gives 7, and 6 XOR 3 gives 5.
                            Case 35 : Evaluate = CLng(v1) And CLng(v2)
                            Case 41 : Evaluate = v1 + v2
                            Case 42 : Evaluate = v1 - v2
                            Case 43 : Evaluate = CLng(v1) Or CLng(v2)
                            Case 44 : Evaluate = CLng(v1) Xor CLng(v2)
                            Case 51
                                Evaluate = 0
                                ' EQ is true for two empty operands and false when only one is
                                ' empty, so an empty variable does not equal 0.
                                If IsNull1 Or RightNull Then
                                    If IsNull1 And RightNull Then Evaluate = 1
                                Else
                                    If v1 = v2 Then Evaluate = 1
                                End If
                            Case 52
                                Evaluate = 0
                                ' For empty operands, NE gives the exact opposite of EQ.
                                If IsNull1 Or RightNull Then
                                    If IsNull1 And RightNull Then
                                        Evaluate = 0
                                    Else
                                        Evaluate = 1
                                    End If
                                Else
                                    If v1 <> v2 Then Evaluate = 1
                                End If
                            ' Ordering comparisons ignore the empty flags, so an empty variable
                            ' compares as 0.
                            Case 53 : If v1 < v2 Then Evaluate = 1 Else Evaluate = 0
                            Case 54 : If v1 <= v2 Then Evaluate = 1 Else Evaluate = 0
                            Case 55 : If v1 > v2 Then Evaluate = 1 Else Evaluate = 0
                            Case 56 : If v1 >= v2 Then Evaluate = 1 Else Evaluate = 0
                        End Select
                        ' A function, or an operator at the start of the group (whose left operand
                        ' is then 0), replaces itself with the result and removes only its right
                        ' operand.
                        If n1 = b1 Or (ExpOp(n1) > 10 And ExpOp(n1) < 30) Then
                            ExpOp(n1) = 1 : ExpVal(n1) = Evaluate : ExpNull(n1) = IsNull2
                            For n2 = n1 + 1 To LastOp
                                ExpOp(n2) = ExpOp(n2 + 1)
                                ExpVal(n2) = ExpVal(n2 + 1)
                                ExpNull(n2) = ExpNull(n2 + 1)
                            Next
                            NumOps -= 1 : LastOp -= 1 : s2 -= 1
                        Else
                            ' A binary operator writes the result over its left operand and
                            ' removes itself and its right operand. At level 2, 1,+,2,*,3 becomes
                            ' 1,+,6.
                            ExpVal(n1 - 1) = Evaluate : ExpNull(n1 - 1) = IsNull2
                            For n2 = n1 To LastOp - 2
                                ExpOp(n2) = ExpOp(n2 + 2) : ExpVal(n2) = ExpVal(n2 + 2) : ExpNull(n2) = ExpNull(n2 + 2)
                            Next
                            NumOps -= 2 : LastOp -= 2 : s2 -= 2
                        End If
                        GoTo oAgain
                    Else
                        IsNull1 = ExpNull(n1) : v1 = ExpVal(n1)
                    End If
                Next
                ' All four levels are done for this group.
                Lo += 1 : If Lo > 4 Then Exit Do
            Loop
            ' Fully reduced; the top of the loop returns the value.
            If NumOps = 1 Then Continue Do
            ' A value directly before the '[' means no operator joins the two.
            If b1 > 1 Then If ExpOp(b1 - 2) = 1 Then errCode = ExpErr.Missing_Operator : Return 0
            If b1 > 0 Then
                ' The group now holds one value at b1, with its ']' at b1+1. The value moves into
                ' the '[' slot and both later slots are removed, so [5] becomes 5.
                ExpOp(b1 - 1) = ExpOp(b1) : ExpVal(b1 - 1) = ExpVal(b1) : ExpNull(b1 - 1) = ExpNull(b1)
                For n1 = b1 To LastOp - 2
                    ExpOp(n1) = ExpOp(n1 + 2) : ExpVal(n1) = ExpVal(n1 + 2) : ExpNull(n1) = ExpNull(n1 + 2)
                Next
                NumOps -= 2 : LastOp -= 2
            Else
                ' More than one token left with no bracket around them means two values are not
                ' joined by an operator.
                errCode = ExpErr.Expression_Sytax_Error : Return 0
            End If
        Loop
    End Function

    ''' <summary>
    ''' For each ATAN token, inserts an extra '[' after it, finds where the first bracketed operand
    ''' closes, requires a '/' and a second bracketed operand, and inserts ']' after that operand.
    ''' So 14,[,a,],/,[,b,] becomes 14,[,[,a,],/,[,b,],]. Returns False when the '/' or the second
    ''' '[' is missing.
    ''' </summary>
    Private Function CheckATANFormat() As Boolean
        Dim n1 As Integer = 0, n2 As Integer
        Do Until n1 = NumOps
            If ExpOp(n1) = 14 Then ' an atan operator
                n1 += 1 ' should be the open bracket
                ' Shifts everything right by one from the end to open slot n1, so each insertion
                ' needs a spare slot in the 101-slot arrays.
                For n2 = NumOps To n1 + 1 Step -1
                    ExpOp(n2) = ExpOp(n2 - 1)
                    ExpVal(n2) = ExpVal(n2 - 1)
                    ExpNull(n2) = ExpNull(n2 - 1)
                Next
                NumOps += 1
                ExpOp(n1) = 2
                ExpVal(n1) = 0
                ExpNull(n1) = False
                n1 += 1 ' point to operator 1
                Dim n As Integer, bCount As Integer, eCount As Integer
                n2 = n1 : bCount = 0 : eCount = 0
                ' Counting brackets from the original '[' finds its matching ']' even when the
                ' operand holds nested groups.
                For n = n2 To NumOps - 1
                    If ExpOp(n) = 2 Then bCount += 1
                    If ExpOp(n) = 3 Then eCount += 1 : If bCount = eCount Then Exit For
                Next
                n2 = n + 1
                ' A first operand that runs to the end leaves no room for the '/'.
                If Not (n2 < NumOps) Then Return False
                If ExpOp(n2) <> 33 Then Return False ' must be a divide operator
                n2 += 1
                If Not (n2 < NumOps) Then Return False
                If ExpOp(n2) <> 2 Then Return False ' expected open bracket
                bCount = 0 : eCount = 0
                For n = n2 To NumOps - 1
                    If ExpOp(n) = 2 Then bCount += 1
                    If ExpOp(n) = 3 Then eCount += 1 : If bCount = eCount Then Exit For
                Next
                n2 = n + 1
                For n = NumOps To n2 + 1 Step -1
                    ExpOp(n) = ExpOp(n - 1)
                    ExpVal(n) = ExpVal(n - 1)
                    ExpNull(n) = ExpNull(n - 1)
                Next
                NumOps += 1
                ExpOp(n2) = 3
                ExpVal(n2) = 0
                ExpNull(n2) = False
            End If
            ' Scanning resumes inside the first operand, so an ATAN nested there is rewritten too.
            n1 += 1
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Reads a variable as text by number range. 0 and numbers outside every range give "". 1–99
    ''' come from the active local block, 100–999 from ComVar, 1000–5399 from SysVar, and 5400 up to
    ''' MAXVarNum from the extended list.
    ''' </summary>
    Public Function GetVariable(ByVal varNum As Integer) As String
        If varNum = 0 Then Return ""
        If varNum > 0 And varNum < 100 Then
            If FixActive Then
                Return Fixp.LocVar(varNum)
            Else
                Return Subs(pLvl).LocVar(varNum)
            End If
        ElseIf varNum > 99 And varNum < 1000 Then
            Return ComVar(varNum)
        ElseIf varNum >= 1000 And varNum < 5400 Then
            Return SysVar(varNum)
        ElseIf varNum >= 5400 And varNum <= MAXVarNum Then
            Return GetExtendedSysVar(varNum)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Writes by the same ranges as GetVariable. Numbers of 0 or less, or above MAXVarNum, are
    ''' ignored without error. Writes from 5400 up go through SetExtendedSysVar, so they also set
    ''' its aliases.
    ''' </summary>
    Public Sub SetVariable(ByVal varNum As Integer, ByVal varValue As String)
        If varNum > 0 And varNum < 100 Then
            If FixActive Then
                Fixp.LocVar(varNum) = varValue
            Else
                Subs(pLvl).LocVar(varNum) = varValue
            End If
        ElseIf varNum > 99 And varNum < 1000 Then
            ComVar(varNum) = varValue
        ElseIf varNum >= 1000 And varNum < 5400 Then
            SysVar(varNum) = varValue
        ElseIf varNum >= 5400 And varNum <= MAXVarNum Then
            SetExtendedSysVar(varNum, varValue)
        End If
    End Sub

    ''' <summary>
    ''' Reads an optional sign, an optional '#', and digits with one decimal point starting at Lp,
    ''' leaving Lp after them. A literal returns its number. With '#', the digits are a variable
    ''' number, the variable's text is returned through Val, and IsNull marks an empty variable.
    ''' '-#5' with #5 = 2 gives -2.
    ''' </summary>
    Private Function GetValue(ByVal InpStr As String, ByRef Lp As Integer, ByRef IsNull As Boolean) As Double
        Dim ValA As String = "", FC As String, VNum As Integer, IsVariable As Boolean = False, IsNeg As Boolean = False
        IsNull = False
        If Lp > Len(InpStr) Then GoTo GoHome
        FC = Mid(InpStr, Lp, 1)
        If FC = "+" Or FC = "-" Then
            If FC = "-" Then IsNeg = True
            Lp += 1 : If Lp > Len(InpStr) Then GoTo GoHome
            FC = Mid(InpStr, Lp, 1)
        End If
        If FC = "#" Then Lp += 1 : IsVariable = True
FV:     If Lp > Len(InpStr) Then GoTo GoHome
        FC = Mid(InpStr, Lp, 1)
        ' No digits leave ValA empty: a bare sign gives 0, and a bare '#' reads as #0, which is
        ' empty.
        If InStr(1, "0123456789." & dpChar, FC) = 0 Then GoTo GoHome
        ' After the first decimal point only digits continue, so '1.2.3' stops at the second
        ' point.
        ValA &= FC : Lp += 1 : If InStr(1, "." & dpChar, FC) Then GoTo FV2
        GoTo FV
FV2:    If Lp > Len(InpStr) Then GoTo GoHome
        FC = Mid(InpStr, Lp, 1)
        If InStr(1, "0123456789", FC) = 0 Then GoTo GoHome
        ValA &= FC : Lp += 1
        GoTo FV2
GoHome: If IsVariable Then
            VNum = Val(ValA)
            If VNum = 0 Then
                ValA = ""
            ElseIf VNum > 0 And VNum < 100 Then
                If FixActive Then
                    ValA = Fixp.LocVar(VNum)
                Else
                    ValA = Subs(pLvl).LocVar(VNum)
                End If
            ElseIf VNum > 99 And VNum < 1000 Then
                ValA = ComVar(VNum)
            ElseIf VNum >= 1000 And VNum < 5400 Then
                ValA = SysVar(VNum)
            ElseIf VNum >= 5400 And VNum <= MAXVarNum Then
                ValA = GetExtendedSysVar(VNum)
            Else
                ' Numbers past MAXVarNum return 0 without being marked empty.
                Return 0
            End If
            If ValA = "" Then IsNull = True
        End If
        If Not ValA = "" Then GetValue = Val(ValA) Else GetValue = 0
        If IsNeg Then GetValue = -GetValue
    End Function

    ''' <summary>
    ''' Writes Base10V as exactly Rlen hex digits, most significant first: 255 with Rlen 2 gives
    ''' 'FF'. Negative values wrap by adding 16^Rlen, so -1 with Rlen 8 gives 'FFFFFFFF'. Values of
    ''' 16^Rlen or more return '0', and fractions are dropped.
    ''' </summary>
    Public Function Base10To16(ByVal Base10V As Double, ByVal Rlen As Integer) As String
        Dim HexStr As String, Digit As Integer, Pwr As Integer
        HexStr = ""
        If Base10V >= 16 ^ Rlen Then Return "0"
        If Base10V < 0 Then Base10V += 16 ^ Rlen
        For Pwr = Rlen - 1 To 0 Step -1
            Digit = CInt(Fix(Base10V / 16 ^ Pwr))
            HexStr &= Mid("0123456789ABCDEF", Digit + 1, 1)
            Base10V -= Digit * 16 ^ Pwr
        Next
        Return HexStr
    End Function

    ''' <summary>
    ''' Strips '&amp;', every 'H' and '0X', then sums the digits from the right with rising powers
    ''' of 16: '&amp;H1F' gives 15 + 1*16 = 31. A character outside 0–9 and A–F is found at position
    ''' 0 and so counts as digit -1.
    ''' </summary>
    Public Function Base16To10(ByVal iVal As String) As Double
        Dim HexStr As String, Digit As Integer
        Base16To10 = 0
        HexStr = Replace(iVal, "&", "").ToUpper : HexStr = Replace(HexStr, "H", "")
        HexStr = Replace(HexStr, "0X", "")
        For Pwr As Integer = 0 To Len(HexStr) - 1
            Digit = InStr(1, "0123456789ABCDEF", Mid(HexStr, Len(HexStr) - Pwr, 1), CompareMethod.Text) - 1
            Base16To10 += Digit * 16 ^ Pwr
        Next
    End Function

    ''' <summary>
    ''' Drops every character with code 32 or below and uppercases the rest, so ' #1 = a ' gives
    ''' '#1=A'.
    ''' </summary>
    Public Function RemoveWhiteSpace(ByVal InpStr As String) As String
        Dim n As Integer
        RemoveWhiteSpace = ""
        For n = 1 To Len(InpStr)
            If AscW(Mid(InpStr, n, 1)) > 32 Then
                RemoveWhiteSpace &= InpStr.Substring(n - 1, 1).ToUpper
            End If
        Next
    End Function

    ''' <summary>
    ''' Writes every alias of a number, because reads match the exact number only. 7100 also writes
    ''' 14100 and 70100; 14100 writes 70100 and 7100; 70100 writes 14100 and 7100. Downward aliases
    ''' to the 7000 range stop at 7949: 14960 writes 70960 but not 7960.
    ''' </summary>
    Public Sub SetExtendedSysVar(ByVal vNum As Integer, ByVal VVal As String)
        If vNum >= 7000 And vNum < 8000 Then
            AddExtendedSysVar(vNum, VVal)
            vNum += 7000
            AddExtendedSysVar(vNum, VVal)
            vNum += 56000
            AddExtendedSysVar(vNum, VVal)
        ElseIf vNum >= 14000 And vNum < 20000 Then
            AddExtendedSysVar(vNum, VVal)
            vNum += 56000
            AddExtendedSysVar(vNum, VVal)
            ' Net of both steps, vNum is now the original number minus 7000.
            vNum -= 63000
            If vNum < 7950 Then AddExtendedSysVar(vNum, VVal)
        ElseIf vNum >= 70000 And vNum < 76000 Then
            AddExtendedSysVar(vNum, VVal)
            vNum -= 56000
            AddExtendedSysVar(vNum, VVal)
            ' Net of both steps, vNum is now the original number minus 63000.
            vNum -= 7000
            If vNum < 7950 Then AddExtendedSysVar(vNum, VVal)
        Else
            AddExtendedSysVar(vNum, VVal)
        End If
    End Sub

    ''' <summary>
    ''' Updates the entry for vNum if there is one, else appends a new one, so each number appears
    ''' once. Slot 0 is never used: an upper bound of 0 means empty, and the first entry goes into
    ''' slot 1.
    ''' </summary>
    Public Sub AddExtendedSysVar(ByVal vNum As Integer, ByVal vVal As String)
        Dim LastIdx As Integer, n As Integer
        LastIdx = UBound(XSysVarNum)
        If LastIdx = 0 Then
            ReDim XSysVarNum(1) : ReDim XSysVarVal(1)
            XSysVarNum(1) = vNum : XSysVarVal(1) = vVal
            Return
        Else
            For n = 1 To LastIdx
                If XSysVarNum(n) = vNum Then XSysVarVal(n) = vVal : Return
            Next
            ReDim Preserve XSysVarNum(LastIdx + 1) : ReDim Preserve XSysVarVal(LastIdx + 1)
            XSysVarNum(LastIdx + 1) = vNum : XSysVarVal(LastIdx + 1) = vVal
        End If
    End Sub

    ''' <summary>
    ''' Linear search from slot 1; a number never written reads as "".
    ''' </summary>
    Public Function GetExtendedSysVar(ByVal vNum As Integer) As String
        If UBound(XSysVarNum) = 0 Then Return ""
        For n As Integer = 1 To UBound(XSysVarNum)
            If XSysVarNum(n) = vNum Then Return (XSysVarVal(n))
        Next
        Return ""
    End Function

    ''' <summary>
    ''' One NamedVars entry: a name and the variable number it stands for.
    ''' </summary>
    Public Structure NVarType
        Public vName As String
        Public vNumber As Integer
    End Structure

    ''' <summary>
    ''' Renames the entry already holding vNum, or appends a new one, so each number has at most one
    ''' name here. The same name can still be given to two numbers; lookups then return the lower
    ''' slot.
    ''' </summary>
    Public Sub SetNamedVariable(ByVal vNum As Integer, ByVal vName As String)
        Dim n As Integer
        For n = 1 To UBound(NamedVars)
            If NamedVars(n).vNumber = vNum Then Exit For
        Next
        ' n is past UBound only when the loop found no match.
        If n <= UBound(NamedVars) Then
            NamedVars(n).vName = vName
        Else
            ReDim Preserve NamedVars(1 + UBound(NamedVars))
            NamedVars(UBound(NamedVars)).vNumber = vNum
            NamedVars(UBound(NamedVars)).vName = vName
        End If
    End Sub

    ''' <summary>
    ''' Case-insensitive match. It also allocates an empty NamedVars on first use, since ParseExp
    ''' calls this for every unknown word.
    ''' </summary>
    Public Function IsNamedVariable(ByVal vName As String) As Boolean
        Dim n As Integer
        If IsNothing(NamedVars) Then ReDim NamedVars(0)
        For n = 1 To UBound(NamedVars)
            If NamedVars(n).vName.ToUpper = vName.ToUpper Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the first match, or 0 for an unknown name, which GetVariable reads as "".
    ''' </summary>
    Private Function GetNamedVariableNumber(ByVal vName As String) As Integer
        Dim n As Integer
        For n = 1 To UBound(NamedVars)
            If NamedVars(n).vName.ToUpper = vName.ToUpper Then Return NamedVars(n).vNumber
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Message text for the ExpErr codes and for further numbers outside the enum (14, 16, 17,
    ''' 102–110). A code not listed leaves the result as Nothing.
    ''' </summary>
    Public Function GetMsgString(ByVal MsgCode As Integer) As String
        Select Case MsgCode
            Case ExpErr.Expression_Sytax_Error : GetMsgString = "Expression Syntax Error"
            Case ExpErr.Grouping_Mismatch : GetMsgString = "Grouping Mismatch"
            Case ExpErr.Missing_Operator : GetMsgString = "Missing Operator"
            Case ExpErr.Invalid_Variable_Number : GetMsgString = "Invalid Variable Number"
            Case ExpErr.Sqr_Operand_Is_Negative : GetMsgString = "Sqr Operand Is Negative"
            Case ExpErr.LN_Operand_Is_Negative : GetMsgString = "LN Operand Is Negative"
            Case ExpErr.Division_by_Zero : GetMsgString = "Division by Zero"
            Case ExpErr.MOD_Division_by_Zero : GetMsgString = "MOD Division by Zero"
            Case ExpErr.Invalid_Character : GetMsgString = "Invalid Character"
            Case ExpErr.Invalid_Character_in_Expression : GetMsgString = "Invalid Character in Expression"
            Case ExpErr.Cannot_Assign_Variable_0 : GetMsgString = "Cannot Assign Variable #0"
            Case ExpErr.Expected_Variable_Number : GetMsgString = "Expected Variable Number"
            Case ExpErr.Expected_Expression : GetMsgString = "Expected Expression"
            Case 14 : GetMsgString = "Cannot change active plane while G68 is active"
            Case ExpErr.ATAN_Format_Error : GetMsgString = "ATAN Format Error"
            Case 16 : GetMsgString = "Expected offset number ""P"""
            Case 17 : GetMsgString = "Offset number out of range"
            Case ExpErr.Operand_Out_Of_Range : GetMsgString = "Operand Out Of Range"
            Case 102 : GetMsgString = "Expected GOTO or THEN"
            Case 103 : GetMsgString = "Block Number not Found"
            Case 104 : GetMsgString = "Expected DO"
            Case 105 : GetMsgString = "Invalid Loop Number"
            Case 106 : GetMsgString = "Loop END not Found"
            Case 107 : GetMsgString = "END Without DO"
            Case 108 : GetMsgString = "Expected variable list"
            Case 109 : GetMsgString = "Invalid variable name"
            Case 110 : GetMsgString = "Expected ""]"""
        End Select
    End Function

    ''' <summary>
    ''' Finds a number literal in strExp and returns its text, with its position in resLp. With
    ''' brackets, it takes the first '[' token and returns the first literal at or after it that is
    ''' not a '#' read. That literal gets a '-' prefix when a negation sign stands before the
    ''' bracket, and "" is returned if no literal exists. Without brackets, the last non-empty value
    ''' token wins, variable reads included. The ParseExp call replaces the shared token list.
    ''' </summary>
    Public Function ExtractExpressionValue(ByVal strExp As String, ByRef resLp As Integer, ByVal resNeg As Boolean) As String
        Dim Lp As Integer
        Dim ValText As String

        Dim n As Integer

        '   Evaluate the expression to extract the value
        ParseExp(strExp, 1)
        ValText = ""
        ExtractExpressionValue = ""
        If NumOps = 0 Then
            Return ""
        ElseIf InStr(1, strExp, "[", CompareMethod.Text) > 0 Then
            '   Multiple level expression check the different levels
            For Lp = 0 To LastOp
                If ExpOp(Lp) = 2 Then   '   begin a new expression level
                    If Lp > 1 Then
                        '   check for negation ahead of the paren
                        If ExpOp(Lp - 1) = 42 And ExpOp(Lp - 2) = 1 And ExpLp(Lp - 1) = ExpLp(Lp - 2) Then
                            resNeg = True
                        End If
                    End If
                    '   Get a variable from the remaining expression
                    For n = Lp To LastOp
                        ' A value whose source character is '#' came from a variable read, not a
                        ' literal, and is skipped.
                        If ExpOp(n) = 1 And Mid(strExp, ExpLp(n), 1) <> "#" Then
                            If resNeg Then
                                ValText = "-" & CStr(ExpVal(n))
                            Else
                                ValText = CStr(ExpVal(n))
                            End If
                            resLp = ExpLp(n)
                            GoTo Got_Var2
                        End If
                    Next
                    ExtractExpressionValue = ""
                    Exit Function
                End If
            Next
Got_Var2:
        Else
            '   Check for single variable expression
            For Lp = 0 To LastOp
                ' Each qualifying token overwrites the previous one, so the final one is returned.
                If ExpOp(Lp) = 1 And ExpNull(Lp) = False Then
                    ValText = CStr(ExpVal(Lp))
                    resLp = ExpLp(Lp)
                End If
            Next
        End If
        Return ValText
    End Function

    ''' <summary>
    ''' Replaces the literal starting at sLp with strRepl and returns the new text. When vNeg is set
    ''' the sign of strRepl is flipped, so '-5' is written as '5' and '5' as '-5'. GetValueAsString
    ''' then steps sLp past the old literal: replacing at 2 in 'X10.5Y2' with '7' gives 'X7Y2'.
    ''' </summary>
    Public Function ReplaceExpressionValue(ByVal strExp As String, ByVal strRepl As String, ByVal sLp As Integer, ByVal vNeg As Boolean) As String
        '   Insert the new value in the block
        Dim strN As String
        If sLp > 1 Then
            strN = Left(strExp, sLp - 1)
        Else
            strN = ""
        End If
        '   If we are replacing a negative value then handle the minus sign on the original
        If vNeg And Left(strRepl, 1) = "-" Then
            strN &= Mid(strRepl, 2)
        Else
            If vNeg Then strN &= "-"
            strN = strN & strRepl
        End If
        '   Get the remainder of the expression
        GetValueAsString(strExp, sLp)
        strN &= Mid(strExp, sLp)
        Return strN
    End Function

    ''' <summary>
    ''' Returns the literal at Lp as GetValue scans it, sign and "#" included, and leaves Lp after it.
    ''' </summary>
    Private Function GetValueAsString(ByVal InpStr As String, ByRef Lp As Integer) As String
        Dim sLp As Integer = Lp, FC As String, IsDec As Boolean = False
        ' At most one sign and then one '#' are taken, in that order.
        If Lp <= Len(InpStr) AndAlso InStr(1, "+-", Mid(InpStr, Lp, 1)) > 0 Then Lp += 1
        If Lp <= Len(InpStr) AndAlso Mid(InpStr, Lp, 1) = "#" Then Lp += 1
        Do While Lp <= Len(InpStr)
            FC = Mid(InpStr, Lp, 1)
            If InStr(1, "." & dpChar, FC) > 0 Then
                If IsDec Then Exit Do
                IsDec = True
            ElseIf InStr(1, "0123456789", FC) = 0 Then
                Exit Do
            End If
            Lp += 1
        Loop
        Return Mid(InpStr, sLp, Lp - sLp)
    End Function

End Module
