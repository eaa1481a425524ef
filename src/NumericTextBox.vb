' A TextBox that holds a number in its Text; either "," or "." reads as the decimal mark.
Public Class NumericTextBox
    Inherits TextBox

    Public Property NumericValue As Double
        Get
            Return Val(Text.Replace(",", "."))
        End Get
        Set(ByVal value As Double)
            Text = value.ToString(Globalization.CultureInfo.InvariantCulture)
        End Set
    End Property

    Public Property NumericValueInteger As Integer
        Get
            Return CInt(NumericValue)
        End Get
        Set(ByVal value As Integer)
            NumericValue = value
        End Set
    End Property

End Class
