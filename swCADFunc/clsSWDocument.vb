Imports System.Runtime.InteropServices.Marshal

''' <summary>
''' Class, welche SolidWorks Funktionen zur Verfügung stellt.
''' Kein Zugriff auf SolidWorks notwendig, um Funktionen nutzen zu können!
''' </summary>
Public Class clsSWDocument

    ''' <summary>
    ''' SolidWorks Document Manager
    ''' </summary>
    Dim swClassFact As SolidWorks.Interop.swdocumentmgr.SwDMClassFactory
    Dim swDocMgr As SolidWorks.Interop.swdocumentmgr.SwDMApplication
    ''' <summary>
    ''' Erzeugt eine Instanz der Klasse clsSWDocument.
    ''' </summary>
    Public Sub New()
        ' Any failure is swallowed and leaves swDocMgr as Nothing, so both methods then return
        ' early without reading files.
        Try
            swClassFact = CreateObject("SwDocumentMgr.SwDMClassFactory")
            swDocMgr = swClassFact.GetApplication("YOUR_DOCUMENT_MANAGER_LICENSE_KEY")
        Catch ex As Exception
        End Try
    End Sub
    Public Function GetPreviewBitmap(ByVal PartName As String, ByVal PartConfig As String, ByRef Success As Boolean) As System.Drawing.Bitmap

        If swDocMgr Is Nothing Then Return Nothing
        Dim ErrorCode As SolidWorks.Interop.swdocumentmgr.SwDmDocumentOpenError
        Dim swDoc As SolidWorks.Interop.swdocumentmgr.SwDMDocument
        Dim swCfgMgr As SolidWorks.Interop.swdocumentmgr.SwDMConfigurationMgr
        Dim swCfg As SolidWorks.Interop.swdocumentmgr.SwDMConfiguration2
        Dim ErrorPreview As SolidWorks.Interop.swdocumentmgr.SwDmPreviewError
        Dim swPicture As stdole.IPictureDisp

        Try
            Success = False

            swDoc = swDocMgr.GetDocument(PartName, SolidWorks.Interop.swdocumentmgr.SwDmDocumentType.swDmDocumentPart, True, ErrorCode)

            swCfgMgr = swDoc.ConfigurationManager

            ' An empty name selects the configuration that was active when the file was saved.
            If PartConfig = "" Then PartConfig = swCfgMgr.GetActiveConfigurationName 'Active Config
            swCfg = swCfgMgr.GetConfigurationByName(PartConfig)

            swPicture = swCfg.GetPreviewBitmap(ErrorPreview)

            'swPicture is now a PictureDispClass Object containing Preview Image
            GetPreviewBitmap = System.Drawing.Image.FromHbitmap(swPicture.Handle)

            ' Success is set only after the bitmap exists; every exception leaves it False.
            Success = True

        Catch ex As Exception
            Success = False
            Return Nothing
        Finally
            ' References are dropped and a collection forced so the COM wrappers can be released
            ' after each call.
            swCfg = Nothing
            If swDoc IsNot Nothing Then swDoc.CloseDoc()
            swDoc = Nothing
            swCfgMgr = Nothing
            swPicture = Nothing
            GC.Collect()
        End Try


    End Function
    ''' <summary>
    ''' Gibt eine Arraylist mit allen Namen der Konfigurationen zurück.
    ''' Gibt true zurück, wenn mehr als eine Konfiguration eingetragen ist!
    ''' </summary>
    ''' <param name="PartName">Bauteilname, auch Pfad möglich</param>
    ''' <param name="ConfigNames">Arraylist mit allen Konfigurationsnamen</param>
    ''' <returns>True, wenn mehr als eine Konfiguration eingetragen ist. False, wenn nur eine vorhanden ist. Kein Zugriff auf SWDocument </returns>
    Public Function GetPartConfigNames(ByVal PartName As String, _
                                       ByRef ConfigNames As ArrayList) As Boolean
        Dim ErrorCode As SolidWorks.Interop.swdocumentmgr.SwDmDocumentOpenError
        Dim swDoc As SolidWorks.Interop.swdocumentmgr.SwDMDocument
        Dim swCfgMgr As SolidWorks.Interop.swdocumentmgr.SwDMConfigurationMgr
        Dim ConfigeName As String
        Dim NamesArray() As String
        Dim cnt As Integer = 0

        GetPartConfigNames = False
        ' Return Nothing from a Boolean function yields False.
        If swDocMgr Is Nothing Then Return Nothing

        Try
            swDoc = swDocMgr.GetDocument(PartName, SolidWorks.Interop.swdocumentmgr.SwDmDocumentType.swDmDocumentPart, True, ErrorCode)
            swCfgMgr = swDoc.ConfigurationManager
            NamesArray = swCfgMgr.GetConfigurationNames
            ' Index 0 is always this localized placeholder, not a configuration, so the list holds
            ' one more entry than the file has configurations. ConfigNames must already exist; it
            ' is appended to, never cleared.
            ConfigNames.Add("(" & cwLanguage.clsLanguage.langStr(340) & ")")
            For Each ConfigeName In NamesArray
                ConfigNames.Add(ConfigeName)
                cnt = cnt + 1
            Next
            ' Only real names are counted: with two configurations the list has three entries and
            ' the result is True.
            If cnt > 1 Then Return True
        Catch ex As Exception
            ' Entries added before the failure stay in ConfigNames.
            Return False
        Finally
            If swDoc IsNot Nothing Then swDoc.CloseDoc()
        End Try
    End Function

End Class
