Imports Microsoft.Win32

Namespace Global.App
    ''' <summary>
    ''' The saved server connections of the import and export wizards (ArcGIS Server REST, WFS,
    ''' PostGIS, Oracle), one store per connection type, kept in the user's registry under
    ''' HKCU\SOFTWARE\MiviLin\VelriVan\Connections\&lt;store&gt;\&lt;name&gt; with the values EndPoint,
    ''' User, Password and Extra (what the connection dialog stores with them: the port of a
    ''' PostGIS connection, whose EndPoint holds server and database joined by the dialog), and Name,
    ''' the name as typed (Mono's registry keeps key names in lower case).
    ''' </summary>
    Friend Module ConnectionStore
        Private Const StoresKey As String = "SOFTWARE\MiviLin\VelriVan\Connections\"

        ''' <summary>The names of the store's connections, sorted; empty when it has none.</summary>
        Friend Function GetConnectionList(ByVal store As String) As List(Of String)
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(StoresKey & store)
                If key Is Nothing Then Return New List(Of String)
                Dim names As New List(Of String)
                For Each subKey As String In key.GetSubKeyNames()
                    Using connection As RegistryKey = key.OpenSubKey(subKey)
                        names.Add(CStr(connection.GetValue("Name", subKey)))
                    End Using
                Next
                Return names.OrderBy(Function(n) n, StringComparer.OrdinalIgnoreCase).ToList()
            End Using
        End Function

        ''' <summary>
        ''' The end point of the named connection, with its user, password and extra value; ""
        ''' (and the arguments unchanged) when the store has no such connection.
        ''' </summary>
        Friend Function GetConnection(ByVal store As String, ByVal name As String, ByRef user As String, ByRef password As String, ByRef extra As String) As String
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(StoresKey & store & "\" & name)
                If key Is Nothing Then Return ""
                user = CStr(key.GetValue("User", ""))
                password = CStr(key.GetValue("Password", ""))
                extra = CStr(key.GetValue("Extra", extra))
                Return CStr(key.GetValue("EndPoint", ""))
            End Using
        End Function

        ''' <summary>Saves (or replaces) the named connection of the store.</summary>
        Friend Sub SetConnection(ByVal store As String, ByVal name As String, ByVal endPoint As String, ByVal user As String, ByVal password As String, ByVal extra As String)
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(StoresKey & store & "\" & name)
                key.SetValue("Name", name)
                key.SetValue("EndPoint", endPoint)
                key.SetValue("User", user)
                key.SetValue("Password", password)
                key.SetValue("Extra", extra)
            End Using
        End Sub

        ''' <summary>Removes the named connection; False when the store has no such connection.</summary>
        Friend Function DeleteConnection(ByVal store As String, ByVal name As String) As Boolean
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(StoresKey & store, True)
                If key Is Nothing OrElse key.OpenSubKey(name) Is Nothing Then Return False
                key.DeleteSubKeyTree(name)
                Return True
            End Using
        End Function

        ''' <summary>
        ''' Makes way for the edited connection: the entry saved under its former name goes, and
        ''' the dialog then saves the edited fields (under the name they now have).
        ''' </summary>
        Friend Function EditConnection(ByVal store As String, ByVal name As String) As Boolean
            Return DeleteConnection(store, name)
        End Function
    End Module
End Namespace
