Namespace My.Resources
    'Recursos de la aplicación (Resources.resx).
    Friend Module Resources
        Friend ReadOnly Property ProgCalculo() As System.Drawing.Bitmap
            Get
                Return CType(New Global.System.Resources.ResourceManager("ActEVSAVAN.Resources", GetType(Resources).Assembly).GetObject("ProgCalculo"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
