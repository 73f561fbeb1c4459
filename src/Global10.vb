''' <summary>
''' Holds shared calculator settings in two classes; same-named fields such as nDec, sImg and
''' Culture are separate storage, so setting one class's copy leaves the other's unchanged.
''' </summary>
Public Class CalcSettings
    ''' <summary>
    ''' A fixed en-US culture keeps "." as the decimal separator whatever the machine locale is.
    ''' </summary>
    Public Shared Culture As New Globalization.CultureInfo("en-US")
    Public Shared nDec As Integer = 15
    Public Shared sImg As String = "i"
    Public Shared frac As Boolean = True
    Public Shared EngineeringNotation As Boolean = True
    Public Shared bCancel As Boolean = False
    Public Shared currentBase As Rational.Base = Rational.Base.Decimal
    Public Shared GoldenRatio As Double = 1.618033988749895
End Class
Public Class Global10
    Public Enum AngleModes
        radians = 0
        degree = 1
        gradian = 2
    End Enum
    Public Enum Base
        Hexadecimal = 0
        [Decimal] = 1
        Octal = 2
        Binary = 3
    End Enum
    Public Shared curBase As Base = Base.Decimal
    Public Shared nDec As Integer = 15
    Public Shared sImg As String = "i"
    Public Shared Culture As New Globalization.CultureInfo("en-US")
    Public Shared angleMode As AngleModes = AngleModes.radians
End Class
