Imports AddinExpress.MSO
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Holds shared, module-wide settings for an Outlook add-in: fixed product names, codes and file
''' names as constants, plus public fields that other code assigns and reads, such as the Outlook
''' application object, the ribbon and the icon list.
''' </summary>
Module modOlFFAss

    Public Const txtApp As String = "DranoNia"
    Public Const txtSect As String = "OlFeiertage"
    ''' <summary>
    ''' txtCommSect has the same value as txtSect, so code using either name gets an identical
    ''' string.
    ''' </summary>
    Public Const txtCommSect As String = "OlFeiertage"
    Public Const txtYear As String = "2020"
    Public Const txtTitel_0 As String = "DranoNia Ferien & Feiertags-Assistent 2020"
    Public Const txtTitel_1 As String = "DranoNia Holidays Wizard 2020"
    ''' <summary>
    ''' This stays Nothing until assigned; the _0 constant holds the German text and _1 the English
    ''' one, as with txtProgName and txtCmdBar.
    ''' </summary>
    Public txtTitel As String
    Public Const txtProgName_0 As String = "Ferien & Feiertags-Assistent 2020"
    Public Const txtProgName_1 As String = "Holidays Wizard 2020"
    Public txtProgName As String
    Public Const txtCmdBar_0 As String = "DranoNia Ferien & Feiertags-Assistent"
    Public Const txtCmdBar_1 As String = "DranoNia Holidays Wizard"
    Public txtCmdBar As String
    Public Const txtProdCodeSingle As String = "ol-feiertage"
    ''' <summary>
    ''' This matches txtProdCodeSingle, so code that compares product codes cannot tell those two
    ''' editions apart.
    ''' </summary>
    Public Const txtProdCodeNet As String = "ol-feiertage"
    Public Const txtProdCodePro As String = "ol-feiertage-server"
    Public Const txtProdCodeUpd As String = "ol-feiertage-upd"
    Public Const txtMailslotID As String = "OlFeiertage_13"
    Public Const LOGFile As String = "ErrorLOG.txt"
    Public Const DATFile As String = "STPFFAss.dat"
    Public Const LICFile As String = "OBVATO_OL-FEIERTAGE.lic"
    Public DOCFile As String
    Public Const HasProVers As Boolean = True
    Public Const IsMultiLanguage As Boolean = False
    Public Const AppNameInTitle As Boolean = False

    ''' <summary>
    ''' Stays Nothing until other code assigns it, since the module gives it no value.
    ''' </summary>
    Public gobjOutlook As Microsoft.Office.Interop.Outlook.Application
    Public gstrAppName As String = "Outlook"
    Public txtVers As String = "v" + _
                        Assembly.GetExecutingAssembly().GetName().Version.Major.ToString + "." + _
                        Assembly.GetExecutingAssembly().GetName().Version.Minor.ToString + "." + _
                        Assembly.GetExecutingAssembly().GetName().Version.Build.ToString
    Public MyRibbon As IRibbonUI
    ''' <summary>
    ''' Declared as Object while holding a string, so code that needs a String must convert it.
    ''' </summary>
    Public DOCVarName As Object = "SSAFFLOPTS"
    Public gilIcons As ImageList

End Module
