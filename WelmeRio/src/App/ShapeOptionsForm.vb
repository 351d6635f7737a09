Imports WelmeRio
Namespace Global.App
Partial Friend Class ShapeOptionsForm

End Class
End Namespace
