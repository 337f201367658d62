Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    '''   Eine stark typisierte Ressourcenklasse zum Suchen von Bildern.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ServerStatus.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property about() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("about", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property delete2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delete2", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property disk_blue() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("disk_blue", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property document_add() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("document_add", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property document_edit() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("document_edit", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property document_view() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("document_view", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property forbidden() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("forbidden", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mail() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mail", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property workstation1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("workstation1", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
