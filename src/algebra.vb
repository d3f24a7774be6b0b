Imports YagiCAD.Yag6Algos
Module algebra
    Public Structure variableitem
        Dim Symbol As String
        Dim Value As Double
    End Structure
    Public myvars() As variableitem
    Public sysvars() As variableitem
    Public mynumvars As Integer = 0
    Public numsysvars As Integer = 0
    Public mydelims As String = " ," & vbTab
    Public scalefactor As Double = 1.0
    Public FrefM As Double = SoL
    Public Class myexception
        Inherits System.Exception
        Friend Sub New(ByVal str As String)
            MyBase.New(str)
        End Sub

    End Class
    Private Sub RaiseError(ByVal msg As String, Optional ByVal ex As Exception = Nothing)
        If TypeOf ex Is myexception Then
            msg &= ". " & ex.Message
        ElseIf ex IsNot Nothing Then
            msg &= ". " & ex.Message
        End If
        Throw New myexception(msg)
    End Sub
    'Variables
    Public Sub AddVar(ByVal Sym As String, ByVal val As Double)
        Dim myindx As Integer = FindVar(Sym)
        If myindx = -1 Then
            mynumvars += 1
            ReDim Preserve myvars(mynumvars)
            myvars(mynumvars - 1).Symbol = Sym
            myvars(mynumvars - 1).Value = val
        Else
            myvars(myindx).Value = val
        End If
    End Sub
    Public Sub ClearVar()
        mynumvars = 0
        ReDim myvars(mynumvars)
    End Sub
    Public Sub AddSVar(ByVal Sym As String, ByVal val As Double)
        numsysvars += 1
        ReDim Preserve sysvars(numsysvars)
        sysvars(numsysvars - 1).Symbol = Sym
        sysvars(numsysvars - 1).Value = val
    End Sub
    Public Sub ClearSVar()
        numsysvars = 0
        ReDim sysvars(numsysvars)
    End Sub
    Public Sub initdef(ByVal scale As Double, ByVal f As Double)
        ClearSVar()
        ClearVar()
        scalefactor = scale
        FrefM = f
    End Sub
    ''' <summary>
    ''' Pads each "*", "/" and "^" with spaces on both sides, and each "+" or "-" too, so that
    ''' parsestring gets operators as separate tokens; brackets and other characters pass through
    ''' unchanged. Example: "2*x+1" becomes "2 * x + 1".
    ''' </summary>
    Private Function SpaceIt(ByVal stin As String) As String
        Dim mystr As String = ""
        For n As Integer = 0 To Len(stin) - 1
            Select Case stin.Chars(n)
                Case "+", "-"
                    'Handle exponential
                    If n <> 0 Then
                        ' Only the previous character is tested, so "1e-3" stays one token for
                        ' Val, but any token ending in e or E followed by a sign also stays
                        ' joined.
                        If stin.Chars(n - 1) = "e" Or stin.Chars(n - 1) = "E" Then
                            mystr &= stin.Chars(n)
                            Continue For
                        End If
                        mystr &= " " & stin.Chars(n) & " "
                        Continue For
                    End If
                    mystr &= stin.Chars(n) & " "
                Case "*", "/", "^"
                    mystr &= " " & stin.Chars(n) & " "
                Case Else
                    mystr &= stin.Chars(n)
            End Select
        Next
        Return mystr
    End Function
    ''' <summary>
    ''' Cuts the trimmed text at the first of ";", "{", "!" or "'". Example: "x = 3 ; note" gives "x
    ''' = 3 " with the trailing space kept. A line that starts with a marker gives "". Case 0 is
    ''' tested before the last-character case, so a lone "!" also gives "".
    ''' </summary>
    Public Function StripComment(ByVal stin As String) As String
        Dim Ky As Char() = ";{!'".ToCharArray
        stin = stin.Trim
        If stin = "" Then
            Return ""
        End If

        Dim idx = stin.IndexOfAny(Ky)
        Select Case idx
            Case -1
                Return stin
            Case 0
                Return ""
            ' When the only marker found is the final character, the whole trimmed text comes back
            ' with the marker still on it.
            Case Len(stin) - 1
                Return stin
            Case Else
                Return stin.Substring(0, idx)
        End Select

    End Function
    ''' <summary>
    ''' Mirror of StripComment with the same markers. It returns the untrimmed text after the first
    ''' marker, or "" when there is no marker or the marker is the last character.
    ''' </summary>
    Public Function GetComment(ByVal stin As String) As String
        Dim Ky As Char() = ";{!'".ToCharArray
        stin = stin.Trim
        If stin = "" Then
            Return ""
        End If

        Dim idx = stin.IndexOfAny(Ky)
        Select Case idx
            Case -1
                Return ""
            Case 0
                Return stin.Substring(1)
            Case Len(stin) - 1
                Return ""
            Case Else
                Return stin.Substring(idx + 1)
        End Select
    End Function
    ''' <summary>
    ''' Same rules as the default StripComment, but every character of ComStr counts as a marker.
    ''' </summary>
    Public Function StripComment(ByVal stin As String, ByVal ComStr As String) As String
        Dim Ky As Char() = ComStr.ToCharArray
        stin = stin.Trim
        If stin = "" Then
            Return ""
        End If

        Dim idx = stin.IndexOfAny(Ky)
        Select Case idx
            Case -1
                Return stin
            Case 0
                Return ""
            Case Len(stin) - 1
                Return stin
            Case Else
                Return stin.Substring(0, idx)
        End Select

    End Function
    ''' <summary>
    ''' True only when the text has an "=" and parsestring of the left side gives an array whose
    ''' upper bound is 0 or less.
    ''' </summary>
    Public Function isDefine(ByVal stin As String) As Boolean
        If stin.IndexOf("=") = -1 Then
            Return False
        End If
        Dim mystr = algebra.getLHS(stin)
        If UBound(parsestring(mystr)) > 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Uses the first "=", so "a=b=c" gives "a". RaiseError throws, so the Return after it is never
    ''' reached.
    ''' </summary>
    Public Function getLHS(ByVal stin As String) As String
        Dim idx As Integer = stin.IndexOf("=")
        If idx = -1 Then
            RaiseError("Bad Define")
            Return ""
        Else
            Return stin.Substring(0, idx).Trim
        End If
    End Function
    ''' <summary>
    ''' The end check uses the untrimmed length, so "x= " passes the check and returns "".
    ''' </summary>
    Public Function getRHS(ByVal stin As String) As String
        Dim idx As Integer = stin.IndexOf("=")
        If idx = -1 Or idx = Len(stin) - 1 Then
            RaiseError("Bad Define")
            Return ""
        Else
            Return stin.Substring(idx + 1).Trim
        End If
    End Function
    ''' <summary>
    ''' Linear, case-sensitive search through the live user entries; the first match wins. An
    ''' unknown name throws instead of returning 0.
    ''' </summary>
    Public Function GetVarVal(ByVal stin As String) As Double
        Dim flg As Boolean = False
        GetVarVal = 0
        For n As Integer = 0 To mynumvars - 1
            If stin = myvars(n).Symbol Then
                GetVarVal = myvars(n).Value
                flg = True
                Exit For
            End If
        Next
        If Not flg Then
            RaiseError("Bad User Defined Variable")
        End If
    End Function
    Public Function isVar(ByVal stin As String) As Boolean
        isVar = False
        For n As Integer = 0 To mynumvars - 1
            If stin = myvars(n).Symbol Then
                Return True
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns the index of the first exact match or -1. AddVar relies on the -1 to decide between
    ''' appending and overwriting.
    ''' </summary>
    Public Function FindVar(ByVal stin As String) As Integer
        FindVar = -1
        For n As Integer = 0 To mynumvars - 1
            If stin = myvars(n).Symbol Then
                Return n
            End If
        Next
    End Function
    Public Function isSVar(ByVal stin As String) As Boolean
        isSVar = False
        For n As Integer = 0 To numsysvars - 1
            If stin = sysvars(n).Symbol Then
                Return True
            End If
        Next
    End Function
    Public Function IsOp(ByVal stin As String) As Boolean
        Select Case stin
            Case "-", "+", "*", "/", "^"
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Accepts only cos, sin and sqr, in any letter case.
    ''' </summary>
    Public Function IsFn(ByVal stin As String) As Boolean
        Select Case stin.ToLower
            Case "cos", "sin", "sqr"
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Same lookup as GetVarVal, but over sysvars, which is where the "_S" results from reducestr
    ''' are read back.
    ''' </summary>
    Public Function GetSVarVal(ByVal stin As String) As Double
        Dim flg As Boolean = False
        GetSVarVal = 0
        For n As Integer = 0 To numsysvars - 1
            If stin = sysvars(n).Symbol Then
                GetSVarVal = sysvars(n).Value
                flg = True
                Exit For
            End If
        Next
        If Not flg Then
            RaiseError("Bad System Variable")
        End If
    End Function
    ''' <summary>
    ''' Resolves one operand. A single token is looked up first among user variables, which win over
    ''' system variables, and then parsed as a number. Anything longer goes through Eval, which
    ''' starts again from the raw input.
    ''' </summary>
    Public Function convnum(ByVal stin As String) As Double
        Dim tmp As String = SpaceIt(stin)
        Dim str As String() = parsestring(tmp)
        ' An empty second slot is taken to mean the input was a single token.
        If str(1) = "" Then
            If isVar(str(0)) Then
                Return GetVarVal(str(0))
            ElseIf isSVar(str(0)) Then
                Return GetSVarVal(str(0))
            Else
                ' Names that match neither table reach Val and quietly evaluate as 0, or as their
                ' leading numeric part.
                Return GetVal(str(0))
            End If
        Else    'have an expression
            'a lot of work for nothing. But maybe it might help with debugging
            Return Eval(stin)
        End If

    End Function
    ''' <summary>
    ''' VB Val reads leading digits, always uses "." as the decimal point and stops at the first
    ''' character it cannot use. So "12abc" gives 12 and "abc" gives 0.
    ''' </summary>
    Public Function GetVal(ByVal stin As String) As Double
        Return (Val(stin))
    End Function
    ''' <summary>
    ''' Each element is lower-cased before the comparison but target is not, so targets must be
    ''' passed in lower case. Returns the leftmost match or -1.
    ''' </summary>
    Public Function FindIdx(ByVal parray() As String, ByVal target As String) As Integer
        FindIdx = -1
        For n As Integer = 0 To PUBound(parray)
            If parray(n).ToLower = target Then
                Return n
            End If
        Next

    End Function
    ''' <summary>
    ''' Returns the leftmost token matching either target. This is what makes operators of equal
    ''' rank evaluate from left to right.
    ''' </summary>
    Public Function FindIdx(ByVal parray() As String, ByVal target1 As String, ByVal target2 As String) As Integer
        FindIdx = -1
        For n As Integer = 0 To PUBound(parray)
            If parray(n).ToLower = target1 Or parray(n).ToLower = target2 Then
                Return n
            End If
        Next
    End Function
    ''' <summary>
    ''' Replaces tokens Fp through Tp, inclusive, with the single token Ip and shrinks the array.
    ''' Example: for ["2","*","3","+","1"], if PUBound gives 4, then Fp=0, Tp=2 and Ip="_S0" give
    ''' ["_S0","+","1"].
    ''' </summary>
    Public Sub ReplaceParams(ByRef pin() As String, ByVal Fp As Integer, ByVal Tp As Integer, _
        ByVal Ip As String)
        Dim temp() As String
        Dim cnt As Integer = PUBound(pin)
        ' memneed is the new upper bound. The Tp-Fp tokens beyond the first in the range are
        ' dropped, so 4-(2-0) = 2.
        Dim memneed = cnt - (Tp - Fp)
        ReDim temp(memneed)
        If Fp > cnt Then
            RaiseError("Bad Operator")
            Exit Sub
        Else
            'Have some work to do
            Dim jj As Integer = 0
            For ix As Integer = 0 To Fp - 1
                temp(jj) = pin(ix)
                jj += 1
            Next
            temp(jj) = Ip
            jj += 1
            For ix As Integer = Tp + 1 To cnt
                temp(jj) = pin(ix)
                jj += 1
            Next
        End If
        ' pin is ByRef, so the caller's array is replaced by a fresh one holding the spliced
        ' tokens.
        ReDim pin(memneed)
        For n As Integer = 0 To memneed
            pin(n) = temp(n)
        Next
    End Sub

    ''' <summary>
    ''' Reduces a bracket-free expression to one token. Each step computes a value, stores it as
    ''' system variable "_S&lt;n&gt;" and splices that name into the token list in place of the
    ''' operands. Later steps read the name back through convnum. The passes run in fixed order:
    ''' each named function (cos, sin, tan, sqr, log, log10, atn, exp, asegs), then "^", then
    ''' "*"/"/", then "+"/"-". This order is the operator precedence.
    ''' </summary>
    Public Function reducestr(ByVal stin As String) As String
        Dim mystr As String = SpaceIt(stin)

        Dim myidx = 0 'point to returned item index
        Dim parray() As String = parsestring(mystr)
        'trig fns
        myidx = FindIdx(parray, "cos")
        While myidx <> -1
            If myidx < PUBound(parray) Then
                ' A function takes only the next single token as its argument, so "cos x*2" is
                ' cos(x)*2. Trig arguments are treated as degrees.
                Dim myval As Double = Math.Cos(Deg2Rad(convnum(parray(myidx + 1))))
                ' The name is built from numsysvars before AddSVar increments it, so each result
                ' gets a fresh index, e.g. "_S4" stored at index 4.
                Dim tr As String = "_S" & numsysvars
                AddSVar(tr, myval)
                ReplaceParams(parray, myidx, myidx + 1, tr)
                myidx = FindIdx(parray, "cos")
            Else
                ' RaiseError throws, so the loop cannot spin forever on the same index.
                RaiseError("Bad Syntax")
            End If
        End While

        myidx = FindIdx(parray, "sin")
        While myidx <> -1
            If myidx < PUBound(parray) Then
                Dim myval As Double = Math.Sin(Deg2Rad(convnum(parray(myidx + 1))))
                Dim tr As String = "_S" & numsysvars
                AddSVar(tr, myval)
                ReplaceParams(parray, myidx, myidx + 1, tr)
                myidx = FindIdx(parray, "sin")
            Else
                RaiseError("Bad Syntax")
            End If
        End While

        myidx = FindIdx(parray, "tan")
        While myidx <> -1
            If myidx < PUBound(parray) Then
                Dim myval As Double = Math.Tan(Deg2Rad(convnum(parray(myidx + 1))))
                Dim tr As String = "_S" & numsysvars
                AddSVar(tr, myval)
                ReplaceParams(parray, myidx, myidx + 1, tr)
                myidx = FindIdx(parray, "tan")
            Else
                RaiseError("Bad Syntax")
            End If
        End While

        myidx = FindIdx(parray, "sqr")
        While myidx <> -1
            If myidx < PUBound(parray) Then
                Dim myval As Double = Math.Sqrt(convnum(parray(myidx + 1)))
                Dim tr As String = "_S" & numsysvars
                AddSVar(tr, myval)
                ReplaceParams(parray, myidx, myidx + 1, tr)
                myidx = FindIdx(parray, "sqr")
            Else
                RaiseError("Bad Syntax")
            End If
        End While

        ' Matching is on the exact token, so "log" never picks up "log10", which gets its own pass
        ' below.
        myidx = FindIdx(parray, "log")
        While myidx <> -1
            If myidx < PUBound(parray) Then
                Dim myval As Double = Math.Log(convnum(parray(myidx + 1)))
                Dim tr As String = "_S" & numsysvars
                AddSVar(tr, myval)
                ReplaceParams(parray, myidx, myidx + 1, tr)
                myidx = FindIdx(parray, "log")
            Else
                RaiseError("Bad Syntax")
            End If
        End While

        myidx = FindIdx(parray, "log10")
        While myidx <> -1
            If myidx < PUBound(parray) Then
                Dim myval As Double = Math.Log10(convnum(parray(myidx + 1)))
                Dim tr As String = "_S" & numsysvars
                AddSVar(tr, myval)
                ReplaceParams(parray, myidx, myidx + 1, tr)
                myidx = FindIdx(parray, "log10")
            Else
                RaiseError("Bad Syntax")
            End If
        End While

        myidx = FindIdx(parray, "atn")
        While myidx <> -1
            If myidx < PUBound(parray) Then
                ' atn returns its result in degrees, matching the degree input of the trig passes
                ' above.
                Dim myval As Double = Rad2Deg(Math.Atan(convnum(parray(myidx + 1))))
                Dim tr As String = "_S" & numsysvars
                AddSVar(tr, myval)
                ReplaceParams(parray, myidx, myidx + 1, tr)
                myidx = FindIdx(parray, "atn")
            Else
                RaiseError("Bad Syntax")
            End If
        End While

        myidx = FindIdx(parray, "exp")
        While myidx <> -1
            If myidx < PUBound(parray) Then
                Dim myval As Double = Math.Exp(convnum(parray(myidx + 1)))
                Dim tr As String = "_S" & numsysvars
                AddSVar(tr, myval)
                ReplaceParams(parray, myidx, myidx + 1, tr)
                myidx = FindIdx(parray, "exp")
            Else
                RaiseError("Bad Syntax")
            End If
        End While

        myidx = FindIdx(parray, "asegs")
        While myidx <> -1
            If myidx < PUBound(parray) Then
                Dim myval As Double = ASegs(convnum(parray(myidx + 1)))
                Dim tr As String = "_S" & numsysvars
                AddSVar(tr, myval)
                ReplaceParams(parray, myidx, myidx + 1, tr)
                myidx = FindIdx(parray, "asegs")
            Else
                RaiseError("Bad Syntax")
            End If
        End While


        'pow
        myidx = FindIdx(parray, "^")
        ' The leftmost "^" is reduced first, so powers group left to right: 2^3^2 gives (2^3)^2 =
        ' 64.
        While myidx <> -1
            If myidx > 0 And myidx < PUBound(parray) Then
                Dim myval As Double = (convnum(parray(myidx - 1))) ^ (convnum(parray(myidx + 1)))
                Dim tr As String = "_S" & numsysvars
                AddSVar(tr, myval)
                ReplaceParams(parray, myidx - 1, myidx + 1, tr)
                myidx = FindIdx(parray, "^")
            Else
                RaiseError("Bad Syntax")
            End If
        End While

        'mult divide
        myidx = FindIdx(parray, "/", "*")
        ' "*" and "/" share one leftmost search, so 8/2*2 gives (8/2)*2 = 8.
        While myidx <> -1
            If myidx > 0 And myidx < PUBound(parray) Then
                Dim myval As Double
                If parray(myidx) = "/" Then
                    myval = (convnum(parray(myidx - 1))) / (convnum(parray(myidx + 1)))
                Else
                    myval = (convnum(parray(myidx - 1))) * (convnum(parray(myidx + 1)))
                End If
                Dim tr As String = "_S" & numsysvars
                AddSVar(tr, myval)
                ReplaceParams(parray, myidx - 1, myidx + 1, tr)
                myidx = FindIdx(parray, "/", "*")
            Else
                RaiseError("Bad Syntax")
            End If
        End While

        'add-sub
        myidx = FindIdx(parray, "+", "-")
        While myidx <> -1
            ' A sign is treated as unary only when it is the first token. Example: "-2+3" is
            ' tokenised as [-,2,+,3], reduced to [_S0,+,3] with _S0 = -2, and gives 1.
            If myidx = 0 Then  'possibly unary minus
                If myidx < PUBound(parray) Then
                    Dim myval As Double
                    If parray(myidx) = "+" Then
                        myval = convnum(parray(myidx + 1))
                    Else
                        myval = -convnum(parray(myidx + 1))
                    End If
                    Dim tr As String = "_S" & numsysvars
                    AddSVar(tr, myval)
                    ReplaceParams(parray, myidx, myidx + 1, tr)
                    myidx = FindIdx(parray, "+", "-")
                Else
                    RaiseError("Bad Syntax")
                End If
            ElseIf myidx > 0 And myidx < PUBound(parray) Then
                Dim myval As Double
                If parray(myidx) = "+" Then
                    myval = (convnum(parray(myidx - 1))) + (convnum(parray(myidx + 1)))
                Else
                    myval = (convnum(parray(myidx - 1))) - (convnum(parray(myidx + 1)))
                End If
                Dim tr As String = "_S" & numsysvars
                AddSVar(tr, myval)
                ReplaceParams(parray, myidx - 1, myidx + 1, tr)
                myidx = FindIdx(parray, "+", "-")
            Else
                RaiseError("Bad Syntax")
            End If
        End While
        ' The result is a token, either number text or an "_S" name, that the caller must pass
        ' through convnum to get a value.
        reducestr = parray(0)
    End Function 'reducestr

    ''' <summary>
    ''' Resolves brackets innermost first by reducing each bracket's contents with reducestr and
    ''' splicing the resulting token back. The flat remainder is then reduced and converted to a
    ''' number. Example: "2*(3+4)" becomes "2 *  _S0 " with _S0 = 7, then reduces to _S1 = 14, which
    ''' is returned.
    ''' </summary>
    Public Function Eval(ByVal stin As String) As Double
        Dim strval = SpaceIt(stin)
        While strval.Contains(")")
            Dim eidx = strval.IndexOf(")")
            Dim bepos As Integer = -1
            ' Scanning back from the first ")" finds the nearest "(", so the pair found never
            ' contains another bracket.
            For n As Integer = eidx To 0 Step -1
                If strval(n) = "(" Then
                    bepos = n
                    Exit For
                End If
            Next
            ' A ")" with no "(" before it throws.
            If bepos = -1 Then
                RaiseError("Unmatched Brackets")
            Else
                ' Spaces around the spliced token are needed because SpaceIt does not space
                ' brackets. Without them, "sin(30)" would become "sin30" instead of "sin 30".
                strval = strval.Substring(0, bepos) & " " & _
                    reducestr(strval.Substring(bepos + 1, eidx - bepos - 1)) & _
                    " " & strval.Substring(eidx + 1)
            End If
        End While
        Eval = convnum(reducestr(strval))
    End Function 'eval
End Module
