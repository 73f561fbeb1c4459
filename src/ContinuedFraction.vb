Imports System.Globalization
Imports System.Numerics
Imports System.Text.RegularExpressions

Public Class ContinuedFraction
    ''' <summary>
    ''' Value that the numeric constructors expand: getTerms reads its numerator and denominator, so
    ''' it must be set before getTerms runs. The list constructors set it from ToNumDen instead.
    ''' </summary>
    Private r As Rational
    ''' <summary>
    ''' Built with New Rational from the same starting value as r in every constructor.
    ''' </summary>
    Public rInitial As Rational

    ''' <summary>
    ''' Term 0 is the leading part. Terms can be non-integer rationals when an instance is built
    ''' from a list, as the Rational scaling operator does. The list also carries the periodic start
    ''' and ExtraCount, which ToNumDen, ToString and the arithmetic operators add to Count when they
    ''' walk the terms.
    ''' </summary>
    Public terms As New TermsList
    ''' <summary>
    ''' The + and * operators set this when either operand is infinite or periodic, and ToString
    ''' then appends ",..." to the term list.
    ''' </summary>
    Public IsInfinite As Boolean ' recurring
    ''' <summary>
    ''' A fixed en-US culture means the Double constructor finds "E" and a '.' decimal point where
    ''' it expects them, and ToString prints the double with '.'.
    ''' </summary>
    Private Shared us As New CultureInfo("en-US")

    ''' <summary>
    ''' Expands numerator/denominator into terms through getTerms, which reads r, so r is assigned
    ''' first.
    ''' </summary>
    Public Sub New(numerator As BigInteger, denominator As BigInteger)
        r = New Rational(numerator, denominator)
        rInitial = New Rational(numerator, denominator)
        getTerms()
    End Sub

    ''' <summary>
    ''' Same as the fraction constructor, but starts from an existing Rational.
    ''' </summary>
    Public Sub New(rtnl As Rational)
        r = New Rational(rtnl)
        rInitial = New Rational(rtnl)
        getTerms()
    End Sub

    ''' <summary>
    ''' Turns the double into a decimal fraction from its 16 significant digits, then expands it.
    ''' The E15 format writes one digit, a point and 15 more digits, so the digits read as an
    ''' integer must be scaled by 10^(exponent - 15).
    ''' </summary>
    Public Sub New(db As Double)
        Dim n As Integer = 0
        Dim output As String = String.Format(us, "{0,25:E15}", db)
        Dim words() As String = Split(output, "E")
        ' Finds the first character that is neither padding from the width-25 format nor a minus
        ' sign, which is the leading digit.
        Dim intDecIndex As Integer = Regex.Match(words(0), "[^- ]").Index
        ' Joins the leading digit with the 15 digits after the point, skipping the point at
        ' intDecIndex + 1.
        Dim intPart As String = words(0)(intDecIndex) & words(0).Substring(intDecIndex + 2)
        Dim exponent As Integer = Integer.Parse(words(1)) - 15
        ' Negative powers of ten go into the denominator instead. Example: 0.5 prints as
        ' 5.000000000000000E-001, so the exponent is -1 - 15 = -16 and the value is
        ' 5000000000000000 / 10^16, which reduces below to 1/2.
        If exponent < 0 Then
            n += (-exponent)
            exponent = 0
        End If
        Dim intValue As BigInteger = BigInteger.Parse(intPart) * BigInteger.Pow(10, exponent)
        ' The sign is taken from the formatted text, because intPart holds digits only.
        If Regex.IsMatch(output, "^(\s*[-])") Then
            intValue = -intValue
        End If
        Dim denValue As BigInteger = BigInteger.Pow(10, n)
        ' For 0.0 the gcd is the denominator itself, so the reduced result is 0/1.
        Dim gcd As BigInteger = BigInteger.GreatestCommonDivisor(intValue, denValue)
        r = New Rational(intValue / gcd, denValue / gcd)
        rInitial = New Rational(r)
        getTerms()
    End Sub

    ''' <summary>
    ''' Takes the terms as given, without re-expanding them. The exception is a single term, which
    ''' is expanded into its own integer terms. r is then recomputed from the terms, so it reflects
    ''' any non-integer terms.
    ''' </summary>
    Public Sub New(terms As List(Of Rational))
        If terms.Count = 1 Then
            Dim cft0 As New ContinuedFraction(terms(0))
            Me.terms.AddRange(cft0.terms)
        Else
            Me.terms.AddRange(terms)
        End If
        Dim rtn As Rational = ToNumDen()
        Me.r = rtn
        Me.rInitial = New Rational(rtn)
    End Sub

    ''' <summary>
    ''' Works like the list constructor and also records the index where the periodic block starts.
    ''' </summary>
    Public Sub New(terms As List(Of Rational), startPositionPeriodic As Integer)
        If terms.Count = 1 Then
            Dim cft0 As New ContinuedFraction(terms(0))
            Me.terms.AddRange(cft0.terms)
        Else
            Me.terms = New TermsList(terms, StartPeriodicPosition)
        End If
        Me.StartPeriodicPosition = startPositionPeriodic
        r = ToNumDen()
        rInitial = New Rational(r)
    End Sub

    ''' <summary>
    ''' The value is stored in the term list itself. The rest of the class reads -1 as "no periodic
    ''' block".
    ''' </summary>
    Public Property StartPeriodicPosition As Integer
        Get
            Return terms.posPeriodic
        End Get
        Set(value As Integer)
            terms.posPeriodic = value
        End Set
    End Property

    ''' <summary>
    ''' Expands r by the Euclidean algorithm with floored quotients: each step splits p/q into a
    ''' quotient plus remainder/q and continues with q/remainder. DivRem truncates toward zero, so a
    ''' negative remainder is raised by q and the quotient lowered by one. Example: -7/3 gives -2
    ''' rem -1, adjusted to -3 rem 2; then 3/2 gives 1 rem 1, and 2/1 gives 2, so the terms are [-3;
    ''' 1, 2]. New terms are appended to whatever the list already holds.
    ''' </summary>
    Public Sub getTerms()
        Dim quotient, remainder As BigInteger
        Dim p As BigInteger = Me.r.Num
        Dim q As BigInteger = Me.r.Den
        ' The loop stops when the remainder reaches zero or 150 terms exist, which bounds the
        ' length of the expansion.
        Do
            quotient = BigInteger.DivRem(p, q, remainder)
            If remainder < 0 Then
                quotient -= 1
                remainder += q
            End If
            p = q
            q = remainder
            ' Term 0 may be zero, for values between 0 and 1; zero quotients after it are not
            ' stored.
            If terms.Count = 0 OrElse quotient <> 0 Then
                'CF terms found from r
                terms.Add(New Rational(quotient, 1))
            End If
        Loop Until q = 0 OrElse terms.Count >= 150
        ' Folds any zero terms present, using the same rules as after arithmetic.
        removeZeros()
    End Sub

    ''' <summary>
    ''' Simplifies zero terms after term 0 using two identities. Two adjacent zeros cancel, because
    ''' [.., a, 0, 0, b, ..] equals [.., a, b, ..]. A single zero merges its neighbours, because
    ''' [.., a, 0, b, ..] equals [.., a + b, ..]. Indices are handled from the back so that earlier
    ''' positions stay valid, and the periodic start is moved down when terms before it are removed.
    ''' </summary>
    Public Sub removeZeros()
        Dim nonZero As New List(Of Integer)
        ' Index 0 is skipped, because a zero integer part is a legitimate term.
        For i As Integer = 1 To terms.Count - 1
            If terms(i).IsZero Then
                nonZero.Add(i)
            End If
        Next
        Do While nonZero.Count <> 0
            ' Walks pairs of zero positions from the back. For a matched pair, the higher index is
            ' removed first so the lower one keeps its position.
            For i As Integer = nonZero.Count - 2 To 0 Step -1
                Dim t1 As Integer = nonZero(i + 1)
                Dim t0 As Integer = nonZero(i)
                If t0 + 1 = t1 Then
                    terms.RemoveAt(t1)
                    terms.RemoveAt(t0)
                    nonZero.RemoveAt(i + 1)
                    nonZero.RemoveAt(i)
                    If StartPeriodicPosition > t0 Then
                        StartPeriodicPosition -= 2
                    End If
                    ' Steps one further back, so the next check uses two entries that both lie
                    ' below the pair just removed.
                    i -= 1
                End If
            Next
            ' Positions have shifted after the removals, so the list of zero positions is rebuilt
            ' from scratch.
            nonZero.Clear()
            'To Continue Eliminating Zeros
            For i As Integer = 1 To terms.Count - 1
                If terms(i).IsZero Then
                    nonZero.Add(i)
                End If
            Next
            Dim firstSign As Integer = terms(0).Sign
            For i As Integer = nonZero.Count - 1 To 0 Step -1
                Dim t0 As Integer = nonZero(i)
                ' Both branches apply [a, 0, b] = [a + b]. A zero at index 1 behind a negative
                ' term 0 folds term 2 straight into term 0. A trailing zero with nothing after it
                ' is simply dropped.
                If t0 > 1 OrElse firstSign <> -1 Then
                    If t0 + 1 < terms.Count Then
                        terms(t0 - 1) += terms(t0 + 1)
                        terms.RemoveAt(t0 + 1)
                    End If
                    If t0 < terms.Count Then
                        terms.RemoveAt(t0)
                    End If
                Else
                    If t0 + 1 < terms.Count Then
                        terms(0) += terms(t0 + 1)
                        terms.RemoveAt(1)
                    End If
                    terms.RemoveAt(1)
                End If
                ' Keeps the periodic start in step with removals that happened before it.
                If StartPeriodicPosition > t0 Then
                    StartPeriodicPosition -= 2
                End If
                nonZero.RemoveAt(i)
            Next
        Loop
    End Sub

    ''' <summary>
    ''' Taken from the folded fraction, because term 0 of the list can be zero.
    ''' </summary>
    Public ReadOnly Property Sign As Integer
        Get
            Return ToNumDen().Sign
        End Get
    End Property

    ''' <summary>
    ''' Compares the stored term lists term by term, using Count only and ignoring ExtraCount. Two
    ''' different expansions of one value, such as [1; 1] and [2], therefore compare unequal.
    ''' </summary>
    Public Shared Operator =(a As ContinuedFraction, b As ContinuedFraction) As Boolean
        Dim last_a As Integer = a.terms.Count - 1
        Dim last_b As Integer = b.terms.Count - 1
        If last_a <> last_b Then
            Return False
        Else
            For i As Integer = 0 To last_a
                If a.terms(i) <> b.terms(i) Then
                    Return False
                End If
            Next
            Return True
        End If
    End Operator

    Public Shared Operator <>(a As ContinuedFraction, b As ContinuedFraction) As Boolean
        Return Not a = b
    End Operator

    ''' <summary>
    ''' Orders the operands by their first differing term. At index 0 and at other even indices a
    ''' larger term means a larger value; at odd indices it means a smaller value, because each
    ''' level of the fraction inverts the comparison. Example: [1; 2] and [1; 3] differ at index 1
    ''' with 2 &lt; 3, so [1; 2] (1.5) is the larger.
    ''' </summary>
    Public Shared Operator >(a As ContinuedFraction, b As ContinuedFraction) As Boolean
        If a.terms(0) > b.terms(0) Then
            Return True
        ElseIf a.terms(0) < b.terms(0) Then
            Return False
        Else
            Dim last_a As Integer = a.terms.Count - 1
            Dim last_b As Integer = b.terms.Count - 1
            Dim last As Integer = Math.Min(last_a, last_b)
            For i As Integer = 1 To last
                If a.terms(i) > b.terms(i) Then
                    If i Mod 2 = 0 Then
                        Return True
                    Else
                        Return False
                    End If
                ElseIf a.terms(i) < b.terms(i) Then
                    If i Mod 2 = 0 Then
                        Return False
                    Else
                        Return True
                    End If
                End If
            Next
            ' The longer expansion goes on as if its term at index last were larger, which
            ' raises the value at an even index and lowers it at an odd one.
            If last_a = last_b Then
                Return False
            End If
            ' Example: [1; 2, 3] (10/7) against [1; 2] (3/2). last is 1, which is odd, and a is
            ' the longer expansion, so the result is False, matching 10/7 < 3/2.
            Return (last_a > last_b) = (last Mod 2 = 0)
        End If
    End Operator

    Public Shared Operator >=(a As ContinuedFraction, b As ContinuedFraction) As Boolean
        ' >= and <= are built from = and >, so they share the term-list equality rule.
        Return a = b OrElse a > b
    End Operator

    ''' <summary>
    ''' Defined as the complement of &gt;=.
    ''' </summary>
    Public Shared Operator <(a As ContinuedFraction, b As ContinuedFraction) As Boolean
        Return Not a >= b
    End Operator

    Public Shared Operator <=(a As ContinuedFraction, b As ContinuedFraction) As Boolean
        Return a = b OrElse a < b
    End Operator

    ''' <summary>
    ''' Multiplies two expansions term by term. Negative operands are replaced by the expansion of
    ''' their absolute value, and the sign is put back at the end. The shorter operand becomes cft1
    ''' with last index n, and the longer becomes cft2 with last index N1. Each step derives the
    ''' next complete quotient p1/q1 from continuants of both inputs and of the output so far, and
    ''' stores its truncated integer part. The final quotient, at m = N1, is expanded in full and
    ''' appended.
    ''' </summary>
    Public Shared Operator *(x As ContinuedFraction, y As ContinuedFraction) As ContinuedFraction
        Dim r3 As ContinuedFraction = Nothing
        Dim s1 As Integer = 1
        Dim s2 As Integer = 1
        ' Periodic start found in the result; it stays -1 until a repeat is detected.
        Dim sPos As Integer = -1
        Try
            Dim cft1 As ContinuedFraction = Nothing
            Dim cft2 As ContinuedFraction = Nothing
            s1 = x.Sign
            s2 = y.Sign
            If s1 = -1 Then
                cft1 = New ContinuedFraction(-x.ToNumDen)
            Else
                cft1 = New ContinuedFraction(x.terms)
            End If
            cft1.StartPeriodicPosition = x.StartPeriodicPosition
            If s2 = -1 Then
                cft2 = New ContinuedFraction(-y.ToNumDen)
            Else
                cft2 = New ContinuedFraction(y.terms)
            End If
            cft2.StartPeriodicPosition = y.StartPeriodicPosition

            Dim r3b As ContinuedFraction = Nothing

            ' Last indices include the extra terms counted by TermsList, and the loops below run
            ' up to these bounds.
            Dim n As Integer = cft1.terms.Count - 1 + cft1.terms.ExtraCount
            Dim N1 As Integer = cft2.terms.Count - 1 + cft2.terms.ExtraCount
            ' Swapping makes cft1 the shorter operand, so its continuants can stop at n while the
            ' loops run on to N1.
            If n > N1 Then
                Dim tmp As ContinuedFraction = cft1
                cft1 = cft2
                cft2 = tmp
                Dim t2 As Integer = n

                n = N1

                N1 = t2

            End If
            ' When both operands have a single term, the product is just the product of those
            ' terms, expanded.
            If n + N1 = 0 Then
                r3 = New ContinuedFraction(cft1.terms(0) * cft2.terms(0))
            ElseIf cft2.terms.Count = 1 OrElse cft1.terms.Count = 1 Then
                r3 = New ContinuedFraction(cft1.ToNumDen * cft2.ToNumDen)
            Else
                ' acp holds the N1 output terms at indices 0..N1-1. acq holds the exact complete
                ' quotient behind each term and is used only to spot repetition.
                Dim acp(N1 - 1) As Rational
                Dim acq(N1 - 1) As Rational

                If N1 = 0 Then
                    ReDim acp(0), acq(0)
                End If

                ' Term 0 is the product of the two leading terms. acq(0) keeps it because the
                ' repeat check compares pairs that reach back to index 0.
                acp(0) = cft1.terms(0) * cft2.terms(0)
                acq(0) = New Rational(acp(0))
                For m As Integer = 1 To n
                    Dim p1 As Rational
                    Dim q1 As Rational

                    ' With only a0 + 1/a1 and b0 + 1/b1, the product is a0*b0 + (a0*a1 + b0*b1 +
                    ' 1)/(a1*b1). So after term 0, the next complete quotient is the p1/q1 below.
                    If m = 1 Then
                        p1 = cft1.terms(1) * cft2.terms(1)
                        q1 = cft1.terms(0) * cft1.terms(1) + cft2.terms(0) * cft2.terms(1) + 1
                    ElseIf m = 2 Then
                        ' k1 and k2 are the two-term continuants K(a1, a2) and K(b1, b2). q1 is
                        ' k1*k2 minus acp(1) times p1, which removes the term already stored at
                        ' index 1.
                        Dim k1 As Rational = cft1.terms(1) * cft1.terms(2) + 1
                        Dim k2 As Rational = cft2.terms(1) * cft2.terms(2) + 1
                        Dim kk As Rational = (cft1.terms(2) * cft2.terms(2))

                        p1 = cft1.terms(0) * cft2.terms(2) * k1 + cft1.terms(2) * cft2.terms(0) * k2 + kk
                        q1 = k1 * k2 - acp(1) * (cft1.terms(0) * cft2.terms(2) * k1 + cft1.terms(2) * cft2.terms(0) * k2 + kk)
                    Else
                        ' From m = 3 on the general form is used: continuants of both operands up
                        ' to index m and of acp up to m - 1. Odd and even m swap the order of the
                        ' two subtracted products.
                        If m Mod 2 <> 0 Then
                            p1 = cft1.Continuant(m, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 3, 2, acp) - (cft1.terms(0) * cft1.Continuant(m, 1) * cft2.Continuant(m - 1, 2) + cft2.terms(0) * cft1.Continuant(m - 1, 2) * cft2.Continuant(m, 1) +
                           cft1.Continuant(m - 1, 2) * cft2.Continuant(m - 1, 2)) * ContinuedFraction.Continuant(m - 2, 1, acp)
                            q1 = (cft1.terms(0) * cft1.Continuant(m, 1) * cft2.Continuant(m - 1, 2) + cft2.terms(0) * cft1.Continuant(m - 1, 2) * cft2.Continuant(m, 1) +
                           cft1.Continuant(m - 1, 2) * cft2.Continuant(m - 1, 2)) * ContinuedFraction.Continuant(m - 1, 1, acp) - cft1.Continuant(m, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 2, 2, acp)
                        Else
                            p1 = (cft1.terms(0) * cft2.Continuant(m - 1, 2) * cft1.Continuant(m, 1) + cft2.terms(0) * cft1.Continuant(m - 1, 2) * cft2.Continuant(m, 1) +
                           cft1.Continuant(m - 1, 2) * cft2.Continuant(m - 1, 2)) * ContinuedFraction.Continuant(m - 2, 1, acp) - cft1.Continuant(m, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 3, 2, acp)
                            q1 = cft1.Continuant(m, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 2, 2, acp) - (cft1.terms(0) * cft2.Continuant(m - 1, 2) * cft1.Continuant(m, 1) + cft2.terms(0) * cft1.Continuant(m - 1, 2) * cft2.Continuant(m, 1) +
                           cft1.Continuant(m - 1, 2) * cft2.Continuant(m - 1, 2)) * ContinuedFraction.Continuant(m - 1, 1, acp)
                        End If
                    End If
                    ' Before the last index, only the truncated integer part is kept as a term;
                    ' BigInteger division rounds toward zero.
                    If N1 > m Then
                        Dim num As BigInteger = p1.Num * q1.Den
                        Dim den As BigInteger = q1.Num * p1.Den
                        Dim p2 As BigInteger = num / den
                        acp(m) = New Rational(p2, 1)

                        ' The repeat check runs only while no period is known and at least one
                        ' operand is periodic. If the exact quotients at m - 1 and m equal an
                        ' earlier adjacent pair at m1 - 1 and m1, the expansion has started to
                        ' cycle.
                        If sPos = -1 AndAlso (x.StartPeriodicPosition > -1 OrElse y.StartPeriodicPosition > -1) Then
                            acq(m) = New Rational(p1.Num * q1.Den, q1.Num * p1.Den)
                            For m1 As Integer = 1 To m - 2
                                If acq(m) = acq(m1) AndAlso acq(m - 1) = acq(m1 - 1) Then
                                    ' Keep terms 0..m - 2: the terms at m - 1 and m begin the block again.
                                    ReDim Preserve acp(m - 2)
                                    ' The block begins at m1 - 1. Zeroing n and N1 gives the
                                    ' second loop below an empty range. Exit For leaves this loop,
                                    ' whose bounds were fixed when it started.
                                    sPos = m1 - 1
                                    N1 = 0
                                    n = 0
                                    Exit For
                                End If
                            Next
                        End If

                        If sPos > -1 Then
                            Exit For
                        End If
                    Else
                        ' Index m = N1 has no slot in acp, so the whole remaining quotient is
                        ' expanded into r3b and appended after acp.
                        r3b = New ContinuedFraction(p1.Num * q1.Den, p1.Den * q1.Num)
                    End If
                Next
                ' Continues past the end of the shorter operand: its continuants stay at n while
                ' the longer operand's continuants advance to m.
                For m As Integer = n + 1 To N1
                    Dim p1 As Rational
                    Dim q1 As Rational
                    If m Mod 2 <> 0 Then
                        p1 = cft1.Continuant(n, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 3, 2, acp) - (cft1.terms(0) * cft1.Continuant(n, 1) * cft2.Continuant(m - 1, 2) + cft2.terms(0) * cft1.Continuant(n - 1, 2) * cft2.Continuant(m, 1) +
                           cft1.Continuant(n - 1, 2) * cft2.Continuant(m - 1, 2)) * ContinuedFraction.Continuant(m - 2, 1, acp)
                        q1 = (cft1.terms(0) * cft1.Continuant(n, 1) * cft2.Continuant(m - 1, 2) + cft2.terms(0) * cft1.Continuant(n - 1, 2) * cft2.Continuant(m, 1) +
                           cft1.Continuant(n - 1, 2) * cft2.Continuant(m - 1, 2)) * ContinuedFraction.Continuant(m - 1, 1, acp) - cft1.Continuant(n, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 2, 2, acp)
                    Else
                        p1 = (cft1.terms(0) * cft2.Continuant(m - 1, 2) * cft1.Continuant(n, 1) + cft2.terms(0) * cft1.Continuant(n - 1, 2) * cft2.Continuant(m, 1) +
                           cft1.Continuant(n - 1, 2) * cft2.Continuant(m - 1, 2)) * ContinuedFraction.Continuant(m - 2, 1, acp) - cft1.Continuant(n, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 3, 2, acp)
                        q1 = cft1.Continuant(n, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 2, 2, acp) - (cft1.terms(0) * cft2.Continuant(m - 1, 2) * cft1.Continuant(n, 1) + cft2.terms(0) * cft1.Continuant(n - 1, 2) * cft2.Continuant(m, 1) +
                           cft1.Continuant(n - 1, 2) * cft2.Continuant(m - 1, 2)) * ContinuedFraction.Continuant(m - 1, 1, acp)
                    End If
                    If N1 > m Then
                        Dim num As BigInteger = p1.Num * q1.Den
                        Dim den As BigInteger = q1.Num * p1.Den
                        Dim p2 As BigInteger = num / den
                        acp(m) = New Rational(p2, 1)

                        If sPos = -1 AndAlso (x.StartPeriodicPosition > -1 OrElse y.StartPeriodicPosition > -1) Then
                            acq(m) = New Rational(p1.Num * q1.Den, q1.Num * p1.Den)
                            For m1 As Integer = 1 To m - 2
                                If acq(m) = acq(m1) AndAlso acq(m - 1) = acq(m1 - 1) Then
                                    sPos = m1 - 1
                                    ReDim Preserve acp(m - 2)
                                    N1 = 0
                                    n = 0
                                    Exit For
                                End If
                            Next
                        End If
                        If sPos > -1 Then
                            Exit For
                        End If
                    Else
                        r3b = New ContinuedFraction(p1.Num * q1.Den, p1.Den * q1.Num)
                    End If
                Next

                ' The result terms are acp followed by the expansion in r3b, and the list
                ' constructor folds them into r.
                Dim terms As New List(Of Rational)
                terms.AddRange(acp)
                If r3b IsNot Nothing Then
                    terms.AddRange(r3b.terms.ToArray)
                End If
                r3 = New ContinuedFraction(terms)
            End If
        Catch ex As Exception
            Throw
        End Try
        ' The result counts as infinite whenever either input is infinite or periodic, whether or
        ' not a repeat was found.
        r3.IsInfinite = x.IsInfinite OrElse y.IsInfinite OrElse x.StartPeriodicPosition > -1 OrElse y.StartPeriodicPosition > -1
        r3.StartPeriodicPosition = sPos
        ' Zero terms are folded after the period index is set, so removals before that index shift
        ' it along.
        r3.removeZeros()
        ' The sign is restored by negating the folded fraction and expanding it again, which
        ' builds a fresh instance with IsInfinite left False.
        If s1 * s2 = -1 Then
            r3 = New ContinuedFraction(-r3.ToNumDen)
        End If
        Return r3
    End Operator

    ''' <summary>
    ''' Divides by multiplying x by 1/y, written as y's terms behind an inserted 0, because [0; b0,
    ''' b1, ...] equals 1/[b0; b1, ...]. Both operands are made non-negative first, and the combined
    ''' sign s is applied to the folded result.
    ''' </summary>
    Public Shared Operator /(x As ContinuedFraction, y As ContinuedFraction) As ContinuedFraction
        Dim r3 As ContinuedFraction = Nothing
        Try
            Dim cft1 As ContinuedFraction = Nothing
            Dim cft2 As ContinuedFraction = Nothing
            Dim s1 As Integer = 1
            If x.Sign < 0 Then
                s1 = -1
            End If
            Dim s2 As Integer = 1
            If y.Sign < 0 Then
                s2 = -1
            End If
            Dim s As Integer = s1 * s2
            If s1 = -1 Then
                ' In both branches x is expanded again from its folded fraction.
                cft1 = New ContinuedFraction(-x.ToNumDen)
            Else
                cft1 = New ContinuedFraction(x.ToNumDen)
            End If
            If s2 = -1 Then
                cft2 = New ContinuedFraction(-y.ToNumDen)
            Else
                ' A positive divisor keeps its own term list, so its periodic data carries into
                ' the product.
                cft2 = New ContinuedFraction(y.terms)
                ' One more for the 0 inserted in front below.
                cft2.StartPeriodicPosition = If(y.StartPeriodicPosition > -1, y.StartPeriodicPosition + 1, -1)
            End If
            cft2.terms.Insert(0, New Rational(0))

            r3 = cft1 * cft2
            If r3.StartPeriodicPosition > -1 Then
                r3.StartPeriodicPosition -= 1
            End If
            ' Expanding the negated fraction again leaves IsInfinite False on the quotient.
            If s = -1 Then
                r3 = New ContinuedFraction(-r3.ToNumDen)
            End If
        Catch ex As Exception
            Throw
        End Try
        Return r3
    End Operator

    ''' <summary>
    ''' Adds two expansions with the same scheme as *: the shorter operand goes first, output terms
    ''' go into acp with exact quotients in acq for the repeat check, and the final complete
    ''' quotient is expanded into r3b. Term 0 is the sum of the leading terms. Each later complete
    ''' quotient comes from continuants of both operands and of acp.
    ''' </summary>
    Public Shared Operator +(x As ContinuedFraction, y As ContinuedFraction) As ContinuedFraction
        Dim r3 As ContinuedFraction = Nothing
        Dim s1 As Integer = 1
        Dim s2 As Integer = 1
        Dim sPos As Integer = -1
        Try
            Dim cft1 As ContinuedFraction = Nothing
            Dim cft2 As ContinuedFraction = Nothing
            If s1 = -1 Then
                cft1 = New ContinuedFraction(x.ToNumDen)
            Else
                cft1 = New ContinuedFraction(x.terms)
            End If
            cft1.StartPeriodicPosition = x.StartPeriodicPosition
            If s2 = -1 Then
                cft2 = New ContinuedFraction(y.ToNumDen)
            Else
                cft2 = New ContinuedFraction(y.terms)
            End If
            cft2.StartPeriodicPosition = y.StartPeriodicPosition
            Dim r3b As ContinuedFraction = Nothing

            Dim n As Integer = cft1.terms.Count - 1 + cft1.terms.ExtraCount
            Dim N1 As Integer = cft2.terms.Count - 1 + cft2.terms.ExtraCount
            If n > N1 Then
                Dim tmp As ContinuedFraction = cft1
                cft1 = cft2
                cft2 = tmp
                Dim t2 As Integer = n

                n = N1

                N1 = t2

            End If
            Dim acp(N1 - 1) As Rational
            Dim acq(N1 - 1) As Rational

            ' With both last indices at 0 the arrays would be empty, so one slot is made for
            ' acp(0).
            If N1 = 0 Then
                ReDim acp(0), acq(0)
            End If

            acp(0) = cft1.terms(0) + cft2.terms(0)
            acq(0) = New Rational(acp(0))
            ' When the shorter operand is a single term, [b0; b1, ...] + a0 equals [a0 + b0; b1,
            ' ...], so only term 0 changes. The periodic start is taken from whichever input has
            ' one, checking x first.
            If n = 0 Then
                Dim terms As New List(Of Rational)
                terms.AddRange(cft2.terms)
                terms(0) = acp(0)
                r3 = New ContinuedFraction(terms)
                If x.StartPeriodicPosition > -1 Then
                    sPos = x.StartPeriodicPosition
                ElseIf y.StartPeriodicPosition > -1 Then
                    sPos = y.StartPeriodicPosition
                End If
            Else
                If N1 >= 1 Then
                    ' With only a1 and b1, the fractional parts add to 1/a1 + 1/b1 = (a1 +
                    ' b1)/(a1*b1), whose reciprocal a1*b1/(a1 + b1) is the next complete quotient.
                    ' Example: [1; 2] + [1; 2] gives acp(0) = 2 and p1/q1 = 4/4 = 1, so the result
                    ' is [2; 1] = 3.
                    Dim p1 As Rational = cft1.terms(1) * cft2.terms(1)
                    Dim q1 As Rational = cft1.terms(1) + cft2.terms(1)
                    If N1 > 1 Then
                        Dim num As BigInteger = p1.Num * q1.Den
                        Dim den As BigInteger = q1.Num * p1.Den
                        Dim p2 As BigInteger = num / den
                        acp(1) = New Rational(p2, 1)
                        acq(1) = New Rational(p1.Num * q1.Den, q1.Num * p1.Den)
                    Else
                        ' With N1 = 1, acp has only one slot, so the rest p1/q1 is expanded in full.
                        r3b = New ContinuedFraction(p1.Num * q1.Den, p1.Den * q1.Num)
                    End If
                End If
                For m As Integer = 2 To n
                    Dim p1 As Rational
                    Dim q1 As Rational
                    If m = 2 Then
                        ' k1 and k2 are K(a1, a2) and K(b1, b2). p1 is the numerator of 1/[a1; a2]
                        ' + 1/[b1; b2] = (a2*k2 + b2*k1)/(k1*k2), and q1 subtracts acp(1) times p1
                        ' from k1*k2.
                        Dim k1 As Rational = cft1.terms(1) * cft1.terms(2) + 1
                        Dim k2 As Rational = cft2.terms(1) * cft2.terms(2) + 1

                        p1 = cft1.terms(2) * k2 + cft2.terms(2) * k1
                        q1 = (k1 * k2 - acp(1) * (cft1.terms(2) * k2 + cft2.terms(2) * k1))
                    Else
                        ' The general step has the same shape as in *, but without the
                        ' integer-part products that the product needed.
                        If m Mod 2 <> 0 Then
                            p1 = cft1.Continuant(m, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 3, 2, acp) - (cft1.Continuant(m - 1, 2) * cft2.Continuant(m, 1) + cft2.Continuant(m - 1, 2) * cft1.Continuant(m, 1)) * ContinuedFraction.Continuant(m - 2, 1, acp)
                            q1 = (cft1.Continuant(m - 1, 2) * cft2.Continuant(m, 1) + cft2.Continuant(m - 1, 2) * cft1.Continuant(m, 1)) * ContinuedFraction.Continuant(m - 1, 1, acp) - (cft1.Continuant(m, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 2, 2, acp))
                        Else
                            p1 = (cft1.Continuant(m - 1, 2) * cft2.Continuant(m, 1) + cft2.Continuant(m - 1, 2) * cft1.Continuant(m, 1)) * ContinuedFraction.Continuant(m - 2, 1, acp) - (cft1.Continuant(m, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 3, 2, acp))
                            q1 = cft1.Continuant(m, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 2, 2, acp) - ((cft1.Continuant(m - 1, 2) * cft2.Continuant(m, 1) + cft2.Continuant(m - 1, 2) * cft1.Continuant(m, 1)) * ContinuedFraction.Continuant(m - 1, 1, acp))
                        End If
                    End If
                    If N1 > m Then
                        Dim num As BigInteger = p1.Num * q1.Den
                        Dim den As BigInteger = q1.Num * p1.Den
                        Dim p2 As BigInteger = num / den
                        acp(m) = New Rational(p2, 1)

                        ' Repeat detection and early exit work as in *, keeping terms 0..m - 2 and
                        ' starting the block at m1 - 1.
                        If sPos = -1 AndAlso (x.StartPeriodicPosition > -1 OrElse y.StartPeriodicPosition > -1) Then
                            acq(m) = New Rational(p1.Num * q1.Den, q1.Num * p1.Den)
                            For m1 As Integer = 1 To m - 2
                                If acq(m) = acq(m1) AndAlso acq(m - 1) = acq(m1 - 1) Then
                                    sPos = m1 - 1
                                    ReDim Preserve acp(m - 2)
                                    N1 = 0
                                    n = 0
                                    Exit For
                                End If
                            Next
                        End If

                        If sPos > -1 Then
                            Exit For
                        End If
                    Else
                        r3b = New ContinuedFraction(p1.Num * q1.Den, p1.Den * q1.Num)
                    End If
                Next
                ' Tail steps past the end of the shorter operand, with its continuants fixed at n.
                For m As Integer = n + 1 To N1
                    Dim p1 As Rational
                    Dim q1 As Rational
                    If m Mod 2 <> 0 Then
                        p1 = cft1.Continuant(n, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 3, 2, acp) - (cft1.Continuant(n - 1, 2) * cft2.Continuant(m, 1) + cft2.Continuant(m - 1, 2) * cft1.Continuant(n, 1)) * ContinuedFraction.Continuant(m - 2, 1, acp)
                        q1 = (cft1.Continuant(n - 1, 2) * cft2.Continuant(m, 1) + cft2.Continuant(m - 1, 2) * cft1.Continuant(n, 1)) * ContinuedFraction.Continuant(m - 1, 1, acp) - (cft1.Continuant(n, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 2, 2, acp))
                    Else
                        p1 = (cft1.Continuant(n - 1, 2) * cft2.Continuant(m, 1) + cft2.Continuant(m - 1, 2) * cft1.Continuant(n, 1)) * ContinuedFraction.Continuant(m - 2, 1, acp) - (cft1.Continuant(n, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 3, 2, acp))
                        q1 = cft1.Continuant(n, 1) * cft2.Continuant(m, 1) * ContinuedFraction.Continuant(m - 2, 2, acp) - ((cft1.Continuant(n - 1, 2) * cft2.Continuant(m, 1) + cft2.Continuant(m - 1, 2) * cft1.Continuant(n, 1)) * ContinuedFraction.Continuant(m - 1, 1, acp))
                    End If
                    If N1 > m Then
                        Dim num As BigInteger = p1.Num * q1.Den
                        Dim den As BigInteger = q1.Num * p1.Den
                        Dim p2 As BigInteger = num / den
                        acp(m) = New Rational(p2, 1)

                        If sPos = -1 AndAlso (x.StartPeriodicPosition > -1 OrElse y.StartPeriodicPosition > -1) Then
                            acq(m) = New Rational(p1.Num * q1.Den, q1.Num * p1.Den)
                            For m1 As Integer = 1 To m - 2
                                If acq(m) = acq(m1) AndAlso acq(m - 1) = acq(m1 - 1) Then
                                    sPos = m1 - 1
                                    ReDim Preserve acp(m - 2)
                                    N1 = 0
                                    n = 0
                                    Exit For
                                End If
                            Next
                        End If
                        If sPos > -1 Then
                            Exit For
                        End If
                    Else
                        r3b = New ContinuedFraction(p1.Num * q1.Den, p1.Den * q1.Num)
                    End If
                Next

                ' Assembles acp and r3b; removeZeros runs below, after the period index is set.
                Dim terms As New List(Of Rational)
                terms.AddRange(acp)
                If r3b IsNot Nothing Then
                    terms.AddRange(r3b.terms.ToArray)
                End If
                r3 = New ContinuedFraction(terms)

            End If
        Catch ex As Exception
            Throw
        End Try
        r3.IsInfinite = x.IsInfinite OrElse y.IsInfinite OrElse x.StartPeriodicPosition > -1 OrElse y.StartPeriodicPosition > -1
        r3.StartPeriodicPosition = sPos
        r3.removeZeros()
        If s1 * s2 = -1 Then
            r3 = New ContinuedFraction(-r3.ToNumDen)
        End If
        Return r3
    End Operator

    ''' <summary>
    ''' True only for the single-term expansion [0].
    ''' </summary>
    Public ReadOnly Property IsZero As Boolean
        Get
            Return terms.Count = 1 AndAlso terms(0).IsZero
        End Get
    End Property

    ''' <summary>
    ''' Scales by rtnl without expanding again, using c*[a0; a1, a2, a3, ...] = [c*a0; a1/c, c*a2,
    ''' a3/c, ...]. Example: [1; 2] (1.5) times 3 gives [3; 2/3], which is 3 + 3/2 = 4.5. Terms can
    ''' therefore become non-integer. A zero factor or a zero value returns [0] at once, since the
    ''' odd terms would otherwise be divided by zero.
    ''' </summary>
    Public Shared Operator *(a As ContinuedFraction, rtnl As Rational) As ContinuedFraction
        Dim terms2 As New List(Of Rational)
        If rtnl.IsZero OrElse a.IsZero Then
            terms2.Add(New Rational(0))
        Else
            terms2.AddRange(a.terms)
            For i As Integer = 0 To terms2.Count - 1
                If i Mod 2 = 0 Then
                    terms2(i) *= rtnl
                Else
                    terms2(i) /= rtnl
                End If
            Next
        End If
        Return New ContinuedFraction(terms2)
    End Operator

    ''' <summary>
    ''' Negates as (-1 - a0) + (1 - f), where f = 1/[a1; a2, ...] is the fractional part. In
    ''' continuants, f = Continuant(last - 1, 2) / Continuant(last, 1), so 1 - f = d/n and the tail
    ''' is the expansion of n/d. Example: [1; 2] (1.5) gives r1 = -2, n = 2 and d = 2 - 1 = 1, so
    ''' the tail is [2] and the result is [-2; 2] = -1.5.
    ''' </summary>
    Public Overloads Shared Operator -(a As ContinuedFraction) As ContinuedFraction
        Dim terms2 As New List(Of Rational)
        Dim last As Integer = a.terms.Count - 1 + a.terms.ExtraCount
        If last = 0 Then
            terms2.Add(-a.terms(0))
        Else
            Dim r1 As Rational = -1 - a.terms(0)
            Dim n As Rational = a.Continuant(last, 1)
            Dim d As Rational = a.Continuant(last, 1) - a.Continuant(last - 1, 2)
            ' A fractional part of 1, as in [2; 1], leaves no fraction: -[2; 1] = [-3].
            If d.IsZero Then Return New ContinuedFraction(r1)
            Dim cf As New ContinuedFraction(n.Num * d.Den, n.Den * d.Num)
            terms2.Add(r1)
            terms2.AddRange(cf.terms)
        End If
        Return New ContinuedFraction(terms2)
    End Operator

    ''' <summary>
    ''' Subtraction adds the negation, so it follows the behaviour of + on the negated expansion.
    ''' </summary>
    Public Overloads Shared Operator -(a As ContinuedFraction, b As ContinuedFraction) As ContinuedFraction
        Return a + (-b)
    End Operator

    ''' <summary>
    ''' Continuant of n consecutive terms starting at index j, built by the recurrence r(0) = 1,
    ''' r(1) = terms(j), r(i) = terms(i - 1 + j)*r(i - 1) + r(i - 2). A negative n gives 0. Example:
    ''' for [1; 2, 3], Continuant(3, 0) runs 1, 1, 3, 10 and Continuant(2, 1) runs 1, 2, 7.
    ''' </summary>
    Public Function Continuant(n As Integer, j As Integer) As Rational
        If n < 0 Then
            Return New Rational(0)
        Else
            Dim r(n) As Rational
            For i As Integer = 0 To n
                If i = 0 Then
                    r(0) = New Rational(1)
                End If
                If i = 1 Then
                    r(1) = terms(j)
                End If
                ' For n of 0 or 1 the value is ready before the recurrence starts.
                If i = n AndAlso n < 2 Then
                    Return r(n)
                End If
                If i > 1 Then
                    r(i) = terms(i - 1 + j) * r(i - 1) + r(i - 2)

                End If
            Next
            Return r(n)
        End If
    End Function

    ''' <summary>
    ''' Same recurrence over a plain array. The operators use it on acp, so index j + n - 1 must
    ''' already be filled.
    ''' </summary>
    Public Shared Function Continuant(n As Integer, j As Integer, c As Rational()) As Rational
        If n < 0 Then
            Return New Rational(0)
        Else
            Dim r(n) As Rational
            For i As Integer = 0 To n
                If i = 0 Then
                    r(0) = New Rational(1)
                End If
                If i = 1 Then
                    r(1) = c(j)
                End If
                If i = n AndAlso n < 2 Then
                    Return r(n)
                End If
                If i > 1 Then
                    r(i) = c(i - 1 + j) * r(i - 1) + r(i - 2)
                End If
            Next
            Return r(n)
        End If
    End Function

    ''' <summary>
    ''' Folds the expansion into a reduced fraction: the continuant of all terms divided by the
    ''' continuant of the terms from index 1. With rational terms this divides two rationals by
    ''' cross-multiplying. Example: [1; 2, 3] gives 10 and 7, so the result is 10/7.
    ''' </summary>
    Public Function ToNumDen() As Rational
        Dim n As Integer = terms.Count + terms.ExtraCount
        Dim r1 As Rational = Continuant(n, 0)
        Dim r2 As Rational = Continuant(n - 1, 1)
        Dim num As BigInteger = r1.Num * r2.Den
        Dim den As BigInteger = r1.Den * r2.Num
        ' Cross-multiplying can leave a common factor, so the result is divided by the gcd.
        Dim gcd As BigInteger = BigInteger.GreatestCommonDivisor(num, den)
        Return New Rational(num / gcd, den / gcd)
    End Function

    Public Function ToDouble() As Double
        Dim n As Integer = terms.Count + terms.ExtraCount
        Dim r1 As Rational = Continuant(n, 0)
        Dim r2 As Rational = Continuant(n - 1, 1)
        Dim num As BigInteger = r1.Num * r2.Den
        Dim den As BigInteger = r1.Den * r2.Num
        Dim gcd As BigInteger = BigInteger.GreatestCommonDivisor(num, den)
        Dim r3 As New Rational(num / gcd, den / gcd)
        Return r3.ToDouble
    End Function

    ''' <summary>
    ''' Renders "[a0; a1, a2] = p/q = whole + (rest/q) = decimal". The periodic block opens with "("
    ''' at StartPeriodicPosition and closes after the last stored term, before any extra terms;
    ''' ",..." marks IsInfinite.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim n As String = ""
        Dim ext As Integer = terms.ExtraCount
        For i As Integer = 0 To terms.Count - 1 + ext
            If i = StartPeriodicPosition Then
                n &= "("
            End If
            n &= terms(i).ToString
            If StartPeriodicPosition > -1 AndAlso i = terms.Count - 1 Then
                n &= ")"
            End If
            If i < terms.Count - 1 + ext Then
                n &= IIf(i = 0, "; ", ", ")
            End If
        Next
        Dim recurring As String = IIf(IsInfinite, ",...", "")
        n = $"[{n}{recurring}] = "
        Dim r2 As Rational = ToNumDen()
        n &= r2.ToString & " = "
        ' The mixed-number part is left out for integers. DivRem truncates toward zero, so -7/3
        ' shows as -2 + (-1/3).
        If Not r2.Den.IsOne Then
            Dim i As BigInteger
            Dim n1 As BigInteger = BigInteger.DivRem(r2.Num, r2.Den, i)
            n &= $"{n1.ToString} + ({i.ToString}/{r2.Den.ToString})"
            n &= " = "
        End If
        ' Printed with en-US, so the decimal separator is '.'.
        n &= ToDouble.ToString(us)
        Return n
    End Function
End Class
