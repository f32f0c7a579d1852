' Holds one animation choice as a read-only pair of display text and stored value, both set once
' in the constructor.
Namespace Model
    Public Class AnimationType

        Sub New(pText As String, pValue As String)
            mText = pText
            mValue = pValue
        End Sub

        Private mText As String
        Public ReadOnly Property Text As String
            Get
                Return Me.mText
            End Get
        End Property

        Private mValue As String
        Public ReadOnly Property Value As String
            Get
                Return Me.mValue
            End Get
        End Property

        ''' <summary>
        ''' Returning the text rather than the value lets list controls show the localized label
        ''' directly.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return mText
        End Function
    End Class
End Namespace
