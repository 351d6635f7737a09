Imports WelmeRio

Namespace Global.App
    ''' <summary>
    ''' The program's My object under the names the App layer and the wizards use: MainForms is
    ''' My.Forms (the default instances, e.g. ResultDialog), Workspace is My.Application (Info), and
    ''' lvl and Computer are My.Computer (Screen, FileSystem).
    ''' </summary>
    Friend Module AppContext
        Friend ReadOnly Property MainForms As Global.WelmeRio.My.MyProject.MyForms
            Get
                Return Global.WelmeRio.My.Forms
            End Get
        End Property
        Friend ReadOnly Property Workspace As Global.WelmeRio.My.MyApplication
            Get
                Return Global.WelmeRio.My.Application
            End Get
        End Property
        Friend ReadOnly Property lvl As Global.WelmeRio.My.MyComputer
            Get
                Return Global.WelmeRio.My.Computer
            End Get
        End Property
        Friend ReadOnly Property Computer As Global.WelmeRio.My.MyComputer
            Get
                Return Global.WelmeRio.My.Computer
            End Get
        End Property
    End Module
End Namespace
