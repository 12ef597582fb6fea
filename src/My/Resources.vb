Imports System.Drawing

Namespace My.Resources

    ''' <summary>
    ''' The add-in's images, read from the PNGs embedded from Resources\ (blank placeholders).
    ''' </summary>
    Friend Module Resources

        Friend ReadOnly Property sync_48 As Bitmap
            Get
                Return GetBitmap("sync_48")
            End Get
        End Property

        Friend ReadOnly Property sync_pb_48 As Bitmap
            Get
                Return GetBitmap("sync_pb_48")
            End Get
        End Property

        Friend ReadOnly Property sync_org_48 As Bitmap
            Get
                Return GetBitmap("sync_org_48")
            End Get
        End Property

        ''' <summary>
        ''' Each property call opens the embedded stream again and returns a new Bitmap, so every
        ''' caller gets its own instance. The resource name is the root namespace, then the name,
        ''' then .png; for example, sync_pb_48 reads MyPhoneExplorer_AddIn.sync_pb_48.png.
        ''' </summary>
        Private Function GetBitmap(ByVal name As String) As Bitmap
            Return New Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("MyPhoneExplorer_AddIn." & name & ".png"))
        End Function

    End Module

End Namespace
