Namespace My.Resources

    ''' <summary>
    ''' The project's own resources. InvalidFile is a blank placeholder image, embedded from
    ''' My\InvalidFile.png.
    ''' </summary>
    Friend Module Resources

        Friend ReadOnly Property InvalidFile() As Bitmap
            Get
                Using akis = GetType(Resources).Assembly.GetManifestResourceStream("LanlaTro.InvalidFile.png"), resim = Image.FromStream(akis)
                    Return New Bitmap(resim)
                End Using
            End Get
        End Property
    End Module
End Namespace
