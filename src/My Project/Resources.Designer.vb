Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("WelnoLin.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property _7z() As Byte()
            Get
                Return CType(ResourceManager.GetObject("_7z", resourceCulture), Byte())
            End Get
        End Property

        Friend ReadOnly Property db() As Byte()
            Get
                Return CType(ResourceManager.GetObject("db", resourceCulture), Byte())
            End Get
        End Property

        Friend ReadOnly Property Folder_1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Folder_1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Folder_2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Folder_2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Ionic_Zip() As Byte()
            Get
                Return CType(ResourceManager.GetObject("Ionic_Zip", resourceCulture), Byte())
            End Get
        End Property

        Friend ReadOnly Property Prop() As String
            Get
                Return ResourceManager.GetString("Prop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SevenZipSharp() As Byte()
            Get
                Return CType(ResourceManager.GetObject("SevenZipSharp", resourceCulture), Byte())
            End Get
        End Property

        Friend ReadOnly Property sql_1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sql_1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sql_2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sql_2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property table_1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("table_1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property table_2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("table_2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
