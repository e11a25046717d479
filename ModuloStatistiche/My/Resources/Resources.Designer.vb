' Stand-in for the lost Resources.resx of this part: its toolbar images are blank placeholders.
Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private Function Vuota() As System.Drawing.Bitmap
            Return New System.Drawing.Bitmap(16, 16)
        End Function

        Friend ReadOnly Property FormulaEvaluatorHS() As System.Drawing.Bitmap
            Get
                Return Vuota()
            End Get
        End Property

        Friend ReadOnly Property saveHS() As System.Drawing.Bitmap
            Get
                Return Vuota()
            End Get
        End Property

        Friend ReadOnly Property PrintHS() As System.Drawing.Bitmap
            Get
                Return Vuota()
            End Get
        End Property

        Friend ReadOnly Property PrintPreviewHS() As System.Drawing.Bitmap
            Get
                Return Vuota()
            End Get
        End Property

        Friend ReadOnly Property FunctionHS() As System.Drawing.Bitmap
            Get
                Return Vuota()
            End Get
        End Property
    End Module
End Namespace
