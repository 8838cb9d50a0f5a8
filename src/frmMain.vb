' Holds the main window's state: the toolbar, menu, list, preview, dialog, print and progress
' controls declared as event-bound fields, plus a large set of per-instance working fields. Every
' String field starts empty, the Long and Integer fields start at zero except the two counters
' that start at one, and every ArrayList and Hashtable is created empty when the form is
' constructed. The constructor runs InitializeComponent only after these initializers, so the
' collections already exist when the controls are built. Dispose releases the component container
' before handing off to the base form.
Imports System.Xml
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True, meaning the call came
        ' through Dispose rather than the finalizer; the Nothing check skips the release when the
        ' container was never created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths, so the form's own window and child controls are
        ' released even when there is no component container.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods attach to these controls through Handles clauses; each field
    ''' is Nothing until assigned, and Friend scope lets other code in the same assembly reach the
    ''' controls directly.
    ''' </summary>
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents btnOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSaveLog As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPrintLog As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents btnTestParse As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAddFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRemoveFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnSeperator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnParse As System.Windows.Forms.ToolStripButton
    Friend WithEvents lstXMLFiles As System.Windows.Forms.ListBox
    Friend WithEvents txtPreview As System.Windows.Forms.TextBox
    Friend WithEvents mnuAddFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemoveFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLogOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTestParse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuParse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgOpenDir As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents dlgPrint As System.Windows.Forms.PrintDialog
    Friend WithEvents dlgPrintPreview As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents dlgSaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Declared WithEvents so the PrintPage event, which PrintDocument raises once per page while
    ''' printing or previewing, can be handled on the form.
    ''' </summary>
    Friend WithEvents printDoc As System.Drawing.Printing.PrintDocument
    Friend WithEvents ProgBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents btnResetDatabase As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHowTo As System.Windows.Forms.ToolStripMenuItem

#Region "Global Variables"

    '*****> Global Strings <*****
    Dim logFile As String = ""
    ''' <summary>
    ''' These fields start as empty strings rather than Nothing, so concatenation and length checks
    ''' on them work before anything is assigned.
    ''' </summary>
    Dim filePreview As String = ""
    Dim folderPath As String = ""
    Dim fileName As String = ""

    'Need to be reset or just local

    '*****MetaID*****
    Dim TrimMetaID As String = ""
    '*****Security Key Reference*****
    Dim SecurityID As String = ""
    '*****Thesaurus Key Reference*****
    Dim ThesaurusID As String = ""
    '*****spatial Key Reference*****
    Dim spatialID As String = ""
    '*****Citation Key Reference*****
    Dim CitationID As String = ""
    '*****Graphic Key Reference*****
    Dim GraphicID As String = ""
    '*****Contact Key Reference*****
    Dim ContactID As String = ""
    '*****Timeperiod Key Reference*****
    Dim timeperiodID As String = ""
    '*****Keyword Key Reference*****
    Dim KeywordID As String = ""
    '*****Access Constraint ID Reference*****
    Dim constraintID As String = ""
    '*****Online Resources ID Key Reference*****
    Dim onlineidkey As String = ""
    '*****Offline Resources ID Key Reference*****
    Dim offlineidkey As String = ""
    '*****Digital Form Key Reference*****
    Dim digitalformkey As String = ""
    '*****Distribution-Standard Key Reference*****
    Dim distandardkey As String = ""
    '*****Temp spatial time key*****
    Dim timekey As String = ""
    '*****Temp spatial contact key*****
    Dim contactkey As String = ""
    '*****Temp spatial graphic key*****
    Dim graphickey As String = ""
    '*****Temp spatial keyword key*****
    Dim keywordkey As String = ""
    '*****Temp spatial thesaurus key*****
    Dim thesauruskey As String = ""
    '******Distribution key****
    Dim distributionkey As String = ""

    '*****record in spatial table already exist******
    Dim recordexist As Boolean = False

    '*******delete temp table ID***************************
    Dim DeleteDQID As Long
    ''' <summary>
    ''' Long fields without an initializer start at zero; like every Dim field in a class they are
    ''' private to this form instance and keep their values between calls until code resets them.
    ''' </summary>
    Dim DeleteDOID As Long
    Dim DeleteSRID As Long
    Dim DeleteEAID As Long
    Dim DeleteDIID As Long
    Dim DeleteMRID As Long
    '*******record count***************************
    Dim recnum As Long
    Dim DeleteRecordnum As Long

    '*****fgdc format id****
    Dim DOKey As String = ""
    Dim EncodingKey As String = ""
    ''' <summary>
    ''' GCSKey has no initializer, so it starts at 0 while the neighbouring String keys start empty;
    ''' an "unset" check must look for 0 here but for an empty string there.
    ''' </summary>
    Dim GCSKey As Integer
    '*****Reference system key
    Dim Referencekey As Integer

    '*****Data Quality record ****
    Dim DQGeneralRecordID As Integer

    '*****Temp spatial online link reference key*****
    Dim OnlineLinkage As String = ""
    Dim ClosingBraceIndex As Integer

    '*****Temp spatial Theme thesaurusperson key*****
    Dim themethesauruskey As String = ""
    '*****Temp spatial place thesaurusperson key*****
    Dim placethesaurus As String = ""
    '*****Temp online option  key*****
    Dim OnlineOptionID As String = ""

    '*****Count for the thesaurus count*****
    Dim thesaurusfirstcount As Integer = 1
    ''' <summary>
    ''' Both counters start at 1, not 0, and keep whatever value they reach for the life of the form
    ''' instance.
    ''' </summary>
    Dim thesaurussecondcount As Integer = 1

    '*****Enttiny Attribute temp key*****
    Dim EAKey As String = ""
    '*****Metadata temp key*****
    Dim MetadataReference As String = ""

    '*****used in spatial****
    Dim clsXmlDocument As New Xml.XmlDocument
    ''' <summary>
    ''' Unlike clsXmlDocument above, which is created with New, IdenDoc is only declared and stays
    ''' Nothing until assigned, so it must be set before any member is used.
    ''' </summary>
    Dim IdenDoc As XmlDocument
    ''' <summary>
    ''' Each ArrayList is created empty per form instance and stores untyped Object items, so values
    ''' read back need converting to their expected type.
    ''' </summary>
    Dim placethesauruskey As New ArrayList
    Dim themekeyword As New ArrayList
    Dim placekeyword As New ArrayList
    Dim themekey As New ArrayList
    Dim placekey As New ArrayList

    ''' <summary>
    ''' ArrayList accepts duplicates and Nothing entries, so these lists keep everything added, in
    ''' insertion order, until cleared.
    ''' </summary>
    Dim Email As New ArrayList
    Dim PhoneNumber As New ArrayList
    Dim AddressType As New ArrayList
    Dim Address As New ArrayList
    Dim Street As New ArrayList
    Dim City As New ArrayList
    Dim State As New ArrayList
    Dim Postal As New ArrayList
    Dim Country As New ArrayList

    Dim distaddresstype As New ArrayList
    Dim distaddress As New ArrayList
    Dim distcity As New ArrayList
    Dim distpostal As New ArrayList
    Dim diststate As New ArrayList
    Dim distcountry As New ArrayList
    Dim distemail As New ArrayList
    Dim distphone As New ArrayList
    Dim distperson As New ArrayList
    Dim distorganization As New ArrayList
    Dim diststaff As New ArrayList
    Dim disttdd As New ArrayList
    Dim distfax As New ArrayList
    Dim disthours As New ArrayList
    Dim distinst As New ArrayList
    Dim distcontactID As New ArrayList

    Dim dataaddresstype As New ArrayList
    Dim dataaddress As New ArrayList
    Dim datacity As New ArrayList
    Dim datapostal As New ArrayList
    Dim datastate As New ArrayList
    Dim datacountry As New ArrayList
    Dim dataemail As New ArrayList
    Dim dataphone As New ArrayList

    Dim metaaddresstype As New ArrayList
    Dim metaaddress As New ArrayList
    Dim metacity As New ArrayList
    Dim metapostal As New ArrayList
    Dim metastate As New ArrayList
    Dim metacountry As New ArrayList
    Dim metaemail As New ArrayList
    Dim metaphone As New ArrayList
    Dim metalink As New ArrayList
    Dim metaprof As New ArrayList

    Dim etylabel As New ArrayList
    Dim etydef As New ArrayList
    Dim etysource As New ArrayList

    ''' <summary>
    ''' minrange and maxrange hold Objects, so comparing them as numbers needs an explicit
    ''' conversion first; comparing them as stored would not order them numerically.
    ''' </summary>
    Dim domainvalue As New ArrayList
    Dim domaindef As New ArrayList
    Dim domainsource As New ArrayList
    Dim minrange As New ArrayList
    Dim maxrange As New ArrayList
    Dim units As New ArrayList
    Dim measurement As New ArrayList
    Dim attributekey As New ArrayList
    Dim dataqualprocessid As New ArrayList
    Dim unrepdomain As New ArrayList
    Dim DQSourceInfoID As New ArrayList

    ''' <summary>
    ''' Each Hashtable maps Object keys to Object values; calling Add with a key already present
    ''' throws ArgumentException, while assigning through the indexer replaces the old value.
    ''' </summary>
    Dim Information As New Hashtable
    Dim Dataqual As New Hashtable
    Dim spdoinfo As New Hashtable
    Dim spref As New Hashtable
    Dim eainfo As New Hashtable
    Dim distinfo As New Hashtable
    Dim metainfo As New Hashtable
    Dim ReaderCommand As New Hashtable
    Dim CommandName As New Hashtable
    Dim PrimaryKey As New Hashtable
    Dim MainCommand As New Hashtable
    Dim DICommand As New Hashtable
#End Region

    ''' <summary>
    ''' Visual Basic runs the field initializers above after the base Form constructor and before
    ''' this body, so every ArrayList and Hashtable already exists when InitializeComponent builds
    ''' and wires the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
