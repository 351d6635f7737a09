Namespace Global.MelroDor
    ''' <summary>
    ''' The licence object ProductConstants.Licensing is declared with. Nothing creates one: this
    ''' install is unregistered.
    ''' </summary>
    Friend Class ETGuse
    End Class
End Namespace
