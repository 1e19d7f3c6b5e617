Namespace My.Resources
    Partial Friend Module Resources

        ''' <summary>Told after the licence window when the product is licensed.</summary>
        Friend ReadOnly Property ldate() As String
            Get
                Return "The product is activated."
            End Get
        End Property

        ''' <summary>Told after the licence window when the product is not licensed.</summary>
        Friend ReadOnly Property lnoact() As String
            Get
                Return "The product is not activated."
            End Get
        End Property

    End Module
End Namespace
