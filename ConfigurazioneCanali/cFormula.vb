Namespace FormulasEditor

    ''' <summary>
    ''' Evaluates the formula of a computed input once the input IDs have been replaced by their
    ''' values: numbers, + - * / ^ (right-associative), unary minus, parentheses and the functions
    ''' ABS SQRT EXP LN LOG SIN COS TAN. The decimal point may be "." or the culture's separator,
    ''' since the values are written with ToString.
    ''' </summary>
    Public Class cFormula

        ''' <summary>
        ''' The parse functions share the text and the cursor, so one instance must not evaluate two
        ''' formulas at once.
        ''' </summary>
        Private mTesto As String
        Private mPos As Integer

        ''' <summary>
        ''' Spaces are removed first, so "1 2" reads as 12. Parsing starts at the lowest precedence.
        ''' Example: "2+3*4^2" gives 4^2=16, then 3*16=48, then 2+48=50. Any text left after a full
        ''' expression throws, so "(1+2))" fails at the last parenthesis.
        ''' </summary>
        Public Function Evaluate(ByVal iFormula As String) As Double
            mTesto = iFormula.Replace(" ", "")
            mPos = 0
            Dim v As Double = Somma()
            If mPos < mTesto.Length Then Throw New FormatException("Carattere inatteso '" & mTesto(mPos) & "' in posizione " & mPos + 1)
            Return v
        End Function

        Private Function Somma() As Double
            Dim v As Double = Prodotto()
            ' The loop keeps addition left-associative: "10-3-2" gives 7-2=5, not 10-1.
            While mPos < mTesto.Length AndAlso (mTesto(mPos) = "+"c Or mTesto(mPos) = "-"c)
                mPos += 1
                If mTesto(mPos - 1) = "+"c Then v += Prodotto() Else v -= Prodotto()
            End While
            Return v
        End Function

        Private Function Prodotto() As Double
            Dim v As Double = Potenza()
            While mPos < mTesto.Length AndAlso (mTesto(mPos) = "*"c Or mTesto(mPos) = "/"c)
                mPos += 1
                If mTesto(mPos - 1) = "*"c Then
                    v *= Potenza()
                Else
                    Dim d As Double = Potenza()
                    ' A zero divisor throws instead of yielding infinity or NaN.
                    If d = 0 Then Throw New DivideByZeroException()
                    v /= d
                End If
            End While
            Return v
        End Function

        Private Function Potenza() As Double
            Dim b As Double = Unario()
            If mPos < mTesto.Length AndAlso mTesto(mPos) = "^"c Then
                mPos += 1
                ' The exponent is parsed by a recursive call, so powers group to the right:
                ' "2^3^2" is 2^9=512. An exponent may carry a sign: "2^-1" is 0.5.
                Return Math.Pow(b, Potenza())
            End If
            Return b
        End Function

        Private Function Unario() As Double
            ' Potenza reads its base through here, so a leading minus binds tighter than the
            ' power: "-2^2" gives 4, not -4.
            If mPos < mTesto.Length AndAlso mTesto(mPos) = "-"c Then
                mPos += 1
                Return -Unario()
            End If
            If mPos < mTesto.Length AndAlso mTesto(mPos) = "+"c Then mPos += 1
            Return Primario()
        End Function

        Private Function Primario() As Double
            If mPos >= mTesto.Length Then Throw New FormatException("Formula incompleta")
            Dim c As Char = mTesto(mPos)
            If c = "("c Then
                mPos += 1
                Dim v As Double = Somma()
                Atteso(")"c)
                Return v
            End If
            ' A run of letters must be a known function followed by a parenthesis. An input ID
            ' left unreplaced fails with "Atteso '('" or "Funzione sconosciuta".
            If Char.IsLetter(c) Then
                Dim ini As Integer = mPos
                While mPos < mTesto.Length AndAlso Char.IsLetter(mTesto(mPos))
                    mPos += 1
                End While
                Dim nome As String = mTesto.Substring(ini, mPos - ini).ToUpperInvariant
                Atteso("("c)
                Dim a As Double = Somma()
                Atteso(")"c)
                Select Case nome
                    Case "ABS" : Return Math.Abs(a)
                    Case "SQRT" : Return Math.Sqrt(a)
                    Case "EXP" : Return Math.Exp(a)
                    Case "LN" : Return Math.Log(a)
                    Case "LOG" : Return Math.Log10(a)
                    Case "SIN" : Return Math.Sin(a)
                    Case "COS" : Return Math.Cos(a)
                    Case "TAN" : Return Math.Tan(a)
                End Select
                Throw New FormatException("Funzione sconosciuta " & nome)
            End If
            Dim sep As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim s As New System.Text.StringBuilder
            ' Only digits and separators are read, and every separator is turned into "." before
            ' an invariant parse. In a comma culture, "3,5" becomes 3.5. A second separator, as in
            ' "1.2.3", makes Double.Parse throw. Exponent notation is not read: "1E5" stops at the
            ' E.
            While mPos < mTesto.Length AndAlso (Char.IsDigit(mTesto(mPos)) Or mTesto(mPos) = "."c Or mTesto(mPos) = sep(0))
                s.Append(If(Char.IsDigit(mTesto(mPos)), mTesto(mPos), "."c))
                mPos += 1
            End While
            If s.Length = 0 Then Throw New FormatException("Carattere inatteso '" & c & "' in posizione " & mPos + 1)
            Return Double.Parse(s.ToString, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Consumes the expected character or throws, giving its one-based position.
        ''' </summary>
        Private Sub Atteso(ByVal c As Char)
            If mPos >= mTesto.Length OrElse mTesto(mPos) <> c Then Throw New FormatException("Atteso '" & c & "' in posizione " & mPos + 1)
            mPos += 1
        End Sub

    End Class

End Namespace
