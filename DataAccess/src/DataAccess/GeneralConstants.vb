Option Strict On

Imports System.Data.OleDb

Namespace DataAccess
Friend Module GeneralConstants
    Private Const DefaultSize As Integer = &H32

    ''' <summary>
    ''' Name of the run history the Results dialog lists, kept next to the log in ET_Temp.
    ''' </summary>
    Private Const HistoryFileName As String = "CYVOVO_History.xml"

    ''' <summary>
    ''' Appends sMessage and its source to the run log (VelriVan.log in the ET_Temp folder, written
    ''' by ralleTra's ETLogs). With bStamp the line carries the date and time. Returns False when the
    ''' log could not be written; never throws.
    ''' </summary>
    Friend Function WriteToLogFile(ByVal sMessage As String, Optional ByVal sSource As String = "", Optional ByVal bStamp As Boolean = False) As Boolean
        Try
            Return ralleTra.ETLogs.ETO_WriteLogEntry(sMessage, sSource, bStamp)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds a run that reached its tool to the history file (CYVOVO_History.xml in ET_Temp): one
    ''' element per run, named after sFunction, with the Input, Input2, Output, Success and
    ''' Parameters attributes the Results dialog reads. sSuccess is "True" or "False".
    ''' </summary>
    Friend Sub WriteTransactionLogEntry(ByVal sFunction As String, ByVal sInput As String, ByVal sOutput As String, ByVal sSuccess As String, Optional ByVal sParameters As String = "", Optional ByVal sInput2 As String = "")
        Try
            Dim sFile As String = IO.Path.Combine(ralleTra.ETLogs.ET_GetTempPath(), HistoryFileName)
            Dim oDoc As New Xml.XmlDocument()
            If IO.File.Exists(sFile) Then
                oDoc.Load(sFile)
            Else
                oDoc.LoadXml("<root/>")
            End If
            Dim oItem As Xml.XmlElement = oDoc.CreateElement(Xml.XmlConvert.EncodeLocalName(sFunction))
            oItem.SetAttribute("Input", sInput)
            oItem.SetAttribute("Input2", sInput2)
            oItem.SetAttribute("Output", sOutput)
            oItem.SetAttribute("Success", sSuccess)
            oItem.SetAttribute("Parameters", sParameters)
            oDoc.DocumentElement.AppendChild(oItem)
            oDoc.Save(sFile)
        Catch ex As Exception
            WriteToLogFile(ex.Message, "WriteTransactionLogEntry", False)
        End Try
    End Sub

    ''' <summary>
    ''' Rejects an invalid argument: throws an ArgumentException naming sArgument.
    ''' </summary>
    Friend Sub ThrowArgumentException(ByVal sArgument As String, ByVal sMessage As String, ByVal bFlag As Boolean)
        Throw New ArgumentException(sMessage, sArgument)
    End Sub

End Module
End Namespace
