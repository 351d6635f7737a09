Imports WelmeRio

Namespace Global.App
    ''' <summary>
    ''' The program's My object under the names the App layer and the wizards use: MainForms is
    ''' My.Forms (the default instances, e.g. ResultDialog), Workspace is My.Application (Info), and
    ''' lvl and Computer are My.Computer (Screen, FileSystem).
    ''' </summary>
    Friend Module AppContext
        Friend ReadOnly Property MainForms As My.MyProject.MyForms
            Get
                Return My.Forms
            End Get
        End Property
        Friend ReadOnly Property Workspace As My.MyApplication
            Get
                Return My.Application
            End Get
        End Property
        Friend ReadOnly Property lvl As My.MyComputer
            Get
                Return My.Computer
            End Get
        End Property
        Friend ReadOnly Property Computer As My.MyComputer
            Get
                Return My.Computer
            End Get
        End Property
    End Module
End Namespace
