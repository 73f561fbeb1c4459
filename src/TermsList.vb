' Holds Rational terms whose tail, from posPeriodic onward, repeats without end; the default
' indexer maps any index past the stored terms back into that repeating block, and ExtraCount is
' 10 when such a block exists.
Imports System.Collections.Generic

Public Class TermsList : Inherits List(Of Rational)
    ''' <summary>
    ''' The default of -1 marks a list with no repeating part.
    ''' </summary>
    Public posPeriodic As Integer = -1

    Public Sub New()
        MyBase.New
    End Sub
    Public Sub New(ByVal terms As List(Of Rational))
        MyBase.New
        Me.AddRange(terms)
    End Sub
    Public Sub New(ByVal terms As List(Of Rational), ByVal startPeriodicPosition As Integer)
        MyBase.New
        Me.AddRange(terms)
        Me.posPeriodic = startPeriodicPosition
    End Sub

    Default Public Overloads Property Items(ByVal index As Integer) As Rational
        Get
            If index < Me.Count Then
                Return Me.Item(index)
            Else
                '   last part -- terms list must have posPeriodic > -1 to allow the next:
                Dim i As Integer = index
                If (i >= Me.Count - 1) Then
                    ' For example, Count 5, posPeriodic 2, index 7 gives 2 + (5 Mod 3) = 4, the
                    ' last stored term.
                    i = posPeriodic + (index - posPeriodic) Mod (Me.Count - posPeriodic)
                End If
                Return Me.Item(i)
            End If
        End Get
        Set(value As Rational)
            ' Writes do no wrapping, so index must be below Count.
            Me.Item(index) = value
        End Set
    End Property
    Public ReadOnly Property ExtraCount As Integer
        Get
            Dim n As Integer = 0
            If posPeriodic > -1 Then n += 10
            Return n
        End Get
    End Property

End Class
