Namespace My.Resources
    ''' <summary>
    ''' The page templates and the script that a packed book is made of.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("weba.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>A chapter page, page/N.html.</summary>
        Friend ReadOnly Property htmle() As String
            Get
                Return ResourceManager.GetString("htmle")
            End Get
        End Property

        ''' <summary>js/js.js: keyboard page turning.</summary>
        Friend ReadOnly Property 键盘翻页JS() As String
            Get
                Return ResourceManager.GetString("键盘翻页JS")
            End Get
        End Property

        ''' <summary>The book's index.html.</summary>
        Friend ReadOnly Property 首页导航() As String
            Get
                Return ResourceManager.GetString("首页导航")
            End Get
        End Property
    End Module
End Namespace
