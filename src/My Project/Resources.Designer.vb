'------------------------------------------------------------------------------
' The program's images. Button_OK, Button_OK_Move and Button_OK_Enter are blank placeholders for
' the missing button art, embedded beside this file as PNG.
'------------------------------------------------------------------------------

Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private Function GetImage(ByVal name As String) As System.Drawing.Bitmap
            Return New System.Drawing.Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("Teldalor." & name & ".png"))
        End Function

        Friend ReadOnly Property Button_OK() As System.Drawing.Bitmap
            Get
                Return GetImage("Button_OK")
            End Get
        End Property

        Friend ReadOnly Property Button_OK_Move() As System.Drawing.Bitmap
            Get
                Return GetImage("Button_OK_Move")
            End Get
        End Property

        Friend ReadOnly Property Button_OK_Enter() As System.Drawing.Bitmap
            Get
                Return GetImage("Button_OK_Enter")
            End Get
        End Property
    End Module
End Namespace
