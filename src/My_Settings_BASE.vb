' Fills in-memory settings from a fixed preset, writes them to an XML file and reads them back.
' Load_Defaults picks one preset through IsUser. Save writes every public property of the object
' held in NotDLL.My_Settings to CONFIG.XML as name, value and type text. Load reads that file
' back, or calls Load_from_StrongName when it is missing, which reads the newer of the two
' per-user configuration files instead. Both readers put each entry into the three shared Setting_
' fields and then call SetValue, which converts the text by its type name and assigns the matching
' property through reflection.
Imports System.Configuration
Imports System.IO
Imports System.Reflection
Imports System.Xml

''' <summary>
''' Holds the user, company and export settings of the selection tool, with partner presets and
''' persistence to CONFIG.XML. It falls back to the per-user application settings file when
''' CONFIG.XML is absent. The field initialisers below match the GARREREL preset, except _Societa.
''' </summary>
Public Class My_Settings_BASE

    ''' <summary>
    ''' No initialiser, so Societa is Nothing until Load_Defaults, Load or a caller assigns it.
    ''' </summary>
    Private _Societa As String
    Private _Indirizzo As String = "Indirizzo"
    Private _CAP As String = "CAP"
    Private _Citta As String = "Citta"
    Private _Provincia As String = "Provincia"
    Private _Stato As String = "Stato"
    Private _Telefono As String = "Telefono"
    Private _Fax As String = "Fax"
    Private _Email As String = "Email"
    Private _AgenziaGarrerel As String = "AgenziaGarrerel"
    Private _PercorsoArchiviazioneProgetti As String = "c:\software_fc\garrerel"
    Private _CodiceUtente As String = "ABCD"
    ''' <summary>
    ''' TextField, TOLERANCE_INDEX and CURRENCY_CODE are plain integers here, and nothing in this
    ''' class checks their range.
    ''' </summary>
    Private _TextField As Integer = 1
    Private _Nome As String = "Nome"
    Private _Cognome As String = "Cognome"
    Private _ExcelLanguage As String = "Italian"
    Private _PrintUserData As Boolean = False
    Private _ExcelDecimalSeparator As String = ","
    Private _TOLERANCE_INDEX As Integer = 2
    Private _TYPE2_EXCEL_EXPORT As Boolean = False
    Private _CURRENCY_CODE As Integer = 0
    ''' <summary>
    ''' Held as Double; when Save writes it, the text takes the decimal mark of the current culture,
    ''' and SetValue reads it back through DecP.
    ''' </summary>
    Private _RATIO_EUR_CHF2 As Double = 1.4

    ''' <summary>
    ''' Assigns the preset of the first name for which IsUser returns True; the ElseIf chain stops
    ''' there, so the order of names decides which preset wins if more than one matches. If no name
    ''' matches, nothing changes and every property keeps its initialiser or an already loaded
    ''' value. Every branch except CARRIER assigns all 22 properties; CARRIER leaves CURRENCY_CODE
    ''' as it was. Load only overwrites properties named in its file, so preset values survive for
    ''' the rest if this runs first.
    ''' </summary>
    Public Sub Load_Defaults()
        'CURRENT: VALORI DA My_Settings.vb CUSTODITI IN MEMORIA -------------------------
        If IsUser("GARREREL") Then
            AgenziaGarrerel = "AgenziaGarrerel"
            CAP = "CAP"
            Citta = "Citta"
            CodiceUtente = "ABCD"
            Cognome = "Cognome"
            CURRENCY_CODE = 0
            Email = "Email"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "Italian"
            Fax = "Fax"
            Indirizzo = "Indirizzo"
            Nome = "Nome"
            PercorsoArchiviazioneProgetti = "c:\software_fc\garrerel"
            PrintUserData = False
            Provincia = "Provincia"
            RATIO_EUR_CHF2 = 1.4
            Societa = "Societa"
            Stato = "Stato"
            Telefono = "Telefono"
            TextField = 1
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
        ElseIf IsUser("MELREMEX") Then
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = "TR"
            Cognome = "c"
            CURRENCY_CODE = 0
            Email = "e"
            ExcelDecimalSeparator = "."
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "n"
            PercorsoArchiviazioneProgetti = "c:\software_fc\MELREMEX"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.2
            Societa = "-"
            Stato = ""
            Telefono = "t"
            TextField = 31
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
        ElseIf IsUser("JALRAREL") Then
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "c"
            CURRENCY_CODE = 0
            Email = "e"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "n"
            PercorsoArchiviazioneProgetti = "c:\software_fc\jalrarel"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.4
            Societa = "-"
            Stato = ""
            Telefono = "t"
            TextField = 13
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False

            ' Within the JALRAREL preset, a PROG_USER2 of "DRAVIRIA" changes only the archive
            ' folder. Every other value stays as assigned above.
            If PROG_USER2 = "DRAVIRIA" Then
                PercorsoArchiviazioneProgetti = "c:\software_fc\DRAVIRIA"
            End If
            'END Jalrarel - Draviria
        ElseIf IsUser("GARRINIX") Then
            AgenziaGarrerel = "-Agency-"
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "c"
            CURRENCY_CODE = 0
            Email = "e"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "n"
            PercorsoArchiviazioneProgetti = "c:\software_fc"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.4
            Societa = "-"
            Stato = ""
            Telefono = "t"
            TextField = 44
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
        ElseIf IsUser("RENSALIO") Then
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "c"
            CURRENCY_CODE = 0
            Email = "e"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "n"
            PercorsoArchiviazioneProgetti = "c:\software_fc"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.4
            Societa = "-"
            Stato = ""
            Telefono = "t"
            TextField = 19
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            'END  RENSALIO
        ElseIf IsUser("FAIR") Then
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "c"
            CURRENCY_CODE = 0
            Email = "e"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "n"
            PercorsoArchiviazioneProgetti = "c:\software_fc"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.0
            Societa = "-"
            Stato = ""
            Telefono = "t"
            TextField = 25
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            'END  FAIR
        ElseIf IsUser("SYROTOR") Then
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "*"
            CURRENCY_CODE = 1
            Email = "*"
            ExcelDecimalSeparator = "."
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "*"
            PercorsoArchiviazioneProgetti = "c:\PELNEDOR_SYROTOR"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.2
            Societa = "*"
            Stato = ""
            Telefono = "*"
            TextField = 63
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            'END  SYROTOR
        ElseIf IsUser("CYBETEC") Then
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "c"
            CURRENCY_CODE = 0
            Email = "e"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "n"
            PercorsoArchiviazioneProgetti = "c:\software_fc\PRIVOZA"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.4
            Societa = "-"
            Stato = ""
            Telefono = "t"
            TextField = 52
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            'END  CYBETEC
        ElseIf IsUser("OEM") Then
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "c"
            CURRENCY_CODE = 0
            Email = "e"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "n"
            PercorsoArchiviazioneProgetti = "c:\software_fc"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.4
            Societa = "-"
            Stato = ""
            Telefono = "t"
            TextField = 19
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            'END  OEM - TorreRa (ex Garrerel)
        ElseIf IsUser("CARRIER") Then
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "*"
            Email = "*"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "*"
            PercorsoArchiviazioneProgetti = "c:\PELNEDOR_CARRIER"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.2
            Societa = "*"
            Stato = ""
            Telefono = "*"
            TextField = 64
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            'END  CARRIER
        ElseIf IsUser("TALTAVIO") Then
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "*"
            CURRENCY_CODE = 0
            Email = "*"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "*"
            PercorsoArchiviazioneProgetti = "c:\PELNEDOR_TALTAVIO"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.2
            Societa = "*"
            Stato = ""
            Telefono = "*"
            TextField = 1
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            'END  TALTAVIO
        ElseIf IsUser("DRAVIRIA") Then
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "*"
            CURRENCY_CODE = 0
            Email = "*"
            ExcelDecimalSeparator = ","
            ExcelLanguage = ""
            Fax = ""
            Indirizzo = ""
            Nome = "*"
            PercorsoArchiviazioneProgetti = "c:\PELNEDOR_DRAVIRIA"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.2
            Societa = "*"
            Stato = ""
            Telefono = "*"
            TextField = 70
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            'END DRAVIRIA
        ElseIf IsUser("MTA") Then
            'My.Settings - MTA
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "c"
            CURRENCY_CODE = 0
            Email = "e"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "n"
            PercorsoArchiviazioneProgetti = "c:\software_fc\MTA"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.4
            Societa = "-"
            Stato = ""
            Telefono = "t"
            TextField = 45
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            'END MTA
        ElseIf IsUser("WELNOTIA") Then
            'My.Settings - WELNOTIA
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "c"
            CURRENCY_CODE = 0
            Email = "e"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "n"
            PercorsoArchiviazioneProgetti = "c:\software_fc\WELNOTIA"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.4
            Societa = "-"
            Stato = ""
            Telefono = "t"
            TextField = 49
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            'END WELNOTIA
        ElseIf IsUser("SYTANIX") Then
            'My.Settings - SYTANIX
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "c"
            CURRENCY_CODE = 0
            Email = "e"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "n"
            PercorsoArchiviazioneProgetti = "c:\software_fc\SYTANIX"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.4
            Societa = "-"
            Stato = ""
            Telefono = "t"
            TextField = 1
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            'END SYTANIX
        ElseIf IsUser("ZENROBEX") Then
            'My.Settings - ZENROBEX
            AgenziaGarrerel = "Agenzia Zenrobex"
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "c"
            CURRENCY_CODE = 0
            Email = "e"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "n"
            PercorsoArchiviazioneProgetti = "c:\software_fc\Zenrobex"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.4
            Societa = "-"
            Stato = ""
            Telefono = "t"
            TextField = 1
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            'END ZENROBEX
        ElseIf IsUser("MILAZO") Then
            'My.Settings - MILAZO
            AgenziaGarrerel = "Agenzia"
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "c"
            CURRENCY_CODE = 1
            Email = "e"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "n"
            PercorsoArchiviazioneProgetti = "c:\software_fc\MILAZO"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.2
            Societa = "-"
            Stato = ""
            Telefono = "t"
            TextField = 3
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            'END MILAZO
        ElseIf IsUser("QUAVEVEL") Then
            'My.Settings - QUAVEVEL
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "c"
            CURRENCY_CODE = 0
            Email = "e"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "n"
            PercorsoArchiviazioneProgetti = "c:\software_fc\QUAVEVEL"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.4
            Societa = "-"
            Stato = ""
            Telefono = "t"
            TextField = 1
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            'END QUAVEVEL
        ElseIf IsUser("ZENVORO") Then
            'My.Settings - ZENVORO
            AgenziaGarrerel = "AgenziaGarrerel"
            CAP = "CAP"
            Citta = "Citta"
            CodiceUtente = ""
            Cognome = "Cognome"
            CURRENCY_CODE = 0
            Email = "Email"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = "Fax"
            Indirizzo = "Indirizzo"
            Nome = "Nome"
            PercorsoArchiviazioneProgetti = "C:\projects"
            PrintUserData = False
            Provincia = "Provincia"
            RATIO_EUR_CHF2 = 1.0
            Societa = "Societa"
            Stato = "Stato"
            Telefono = "Telefono"
            TextField = 1
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            'END ZENVORO
        End If
        'END CURRENT: VALORI DA My_Settings.vb CUSTODITI IN MEMORIA ---------------------
    End Sub

    ''' <summary>
    ''' If NotDLL.My_Settings holds this type, each property name is the key Save writes and Load
    ''' looks up with a case-sensitive GetProperty, so renaming a property makes previously saved
    ''' entries under the old name be skipped.
    ''' </summary>
    Public Property Societa() As String
        Get
            Return _Societa
        End Get
        Set(value As String)
            _Societa = value
        End Set
    End Property

    Public Property Indirizzo() As String
        Get
            Return _Indirizzo
        End Get
        Set(value As String)
            _Indirizzo = value
        End Set
    End Property

    Public Property CAP() As String
        Get
            Return _CAP
        End Get
        Set(value As String)
            _CAP = value
        End Set
    End Property

    Public Property Citta() As String
        Get
            Return _Citta
        End Get
        Set(value As String)
            _Citta = value
        End Set
    End Property

    Public Property Provincia() As String
        Get
            Return _Provincia
        End Get
        Set(value As String)
            _Provincia = value
        End Set
    End Property

    Public Property Stato() As String
        Get
            Return _Stato
        End Get
        Set(value As String)
            _Stato = value
        End Set
    End Property

    Public Property Telefono() As String
        Get
            Return _Telefono
        End Get
        Set(value As String)
            _Telefono = value
        End Set
    End Property

    Public Property Fax() As String
        Get
            Return _Fax
        End Get
        Set(value As String)
            _Fax = value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(value As String)
            _Email = value
        End Set
    End Property

    Public Property AgenziaGarrerel() As String
        Get
            Return _AgenziaGarrerel
        End Get
        Set(value As String)
            _AgenziaGarrerel = value
        End Set
    End Property

    ''' <summary>
    ''' Save builds its own CONFIG.XML folder from the assembly name, not from this path, so
    ''' changing this value does not move the settings file.
    ''' </summary>
    Public Property PercorsoArchiviazioneProgetti() As String
        Get
            Return _PercorsoArchiviazioneProgetti
        End Get
        Set(value As String)
            _PercorsoArchiviazioneProgetti = value
        End Set
    End Property

    Public Property CodiceUtente() As String
        Get
            Return _CodiceUtente
        End Get
        Set(value As String)
            _CodiceUtente = value
        End Set
    End Property

    Public Property TextField() As Integer
        Get
            Return _TextField
        End Get
        Set(value As Integer)
            _TextField = value
        End Set
    End Property

    Public Property Nome() As String
        Get
            Return _Nome
        End Get
        Set(value As String)
            _Nome = value
        End Set
    End Property

    Public Property Cognome() As String
        Get
            Return _Cognome
        End Get
        Set(value As String)
            _Cognome = value
        End Set
    End Property

    Public Property ExcelLanguage() As String
        Get
            Return _ExcelLanguage
        End Get
        Set(value As String)
            _ExcelLanguage = value
        End Set
    End Property

    Public Property PrintUserData() As Boolean
        Get
            Return _PrintUserData
        End Get
        Set(value As Boolean)
            _PrintUserData = value
        End Set
    End Property

    Public Property ExcelDecimalSeparator() As String
        Get
            Return _ExcelDecimalSeparator
        End Get
        Set(value As String)
            _ExcelDecimalSeparator = value
        End Set
    End Property

    Public Property TOLERANCE_INDEX() As Integer
        Get
            Return _TOLERANCE_INDEX
        End Get
        Set(value As Integer)
            _TOLERANCE_INDEX = value
        End Set
    End Property

    Public Property TYPE2_EXCEL_EXPORT() As Boolean
        Get
            Return _TYPE2_EXCEL_EXPORT
        End Get
        Set(value As Boolean)
            _TYPE2_EXCEL_EXPORT = value
        End Set
    End Property

    Public Property CURRENCY_CODE() As Integer
        Get
            Return _CURRENCY_CODE
        End Get
        Set(value As Integer)
            _CURRENCY_CODE = value
        End Set
    End Property

    Public Property RATIO_EUR_CHF2() As Double
        Get
            Return _RATIO_EUR_CHF2
        End Get
        Set(value As Double)
            _RATIO_EUR_CHF2 = value
        End Set
    End Property

    ''' <summary>
    ''' Writes one setting element per public property to CONFIG.XML and replaces any earlier file;
    ''' Load later matches entries by name only, so the order in which GetProperties returns them
    ''' does not matter.
    ''' </summary>
    Public Sub Save()

        ' Indent only affects layout; Load finds elements by tag name, so the whitespace it adds
        ' is ignored on reading.
        Dim MySetting_XmlWriterSettings As New System.Xml.XmlWriterSettings
        MySetting_XmlWriterSettings.Indent = True

        ' The folder name comes from the file name of the assembly that holds this code, with
        ' ".exe" appended again; for an assembly at C:\App\Tool.exe the file goes to the user data
        ' folder plus "\Tool.exe\CONFIG.XML". Load builds the same path.
        Dim app_name As String = Path.GetFileNameWithoutExtension(Assembly.GetExecutingAssembly.Location)
        Dim DIRECTORY_PER_ALL_USERS As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\" & app_name & ".exe\"

        ' XmlWriter.Create cannot create missing folders, so the folder is created first on a new
        ' machine or user profile.
        If Not Directory.Exists(DIRECTORY_PER_ALL_USERS) Then
            Directory.CreateDirectory(DIRECTORY_PER_ALL_USERS)
        End If

        ' The Using block closes the writer and flushes the file even if a property read throws
        ' part way through.
        Using xmlWriter As XmlWriter = XmlWriter.Create(DIRECTORY_PER_ALL_USERS & "CONFIG.XML", MySetting_XmlWriterSettings)

            xmlWriter.WriteStartDocument()
            ' Load finds setting elements anywhere in the document, so this root name is not
            ' checked there; Load_from_StrongName looks for the same element name, but in the user
            ' configuration file.
            xmlWriter.WriteStartElement("PELNEDOR.My.MySettings")
            ' Reflects over the runtime type of NotDLL.My_Settings, so the set of entries written
            ' follows that object's public properties, not the fields listed in this class.
            Dim settings As PropertyInfo() = NotDLL.My_Settings.GetType().GetProperties()
            For Each setting As PropertyInfo In settings
                xmlWriter.WriteStartElement("setting")
                Dim metakey As String = setting.Name
                xmlWriter.WriteElementString("name", metakey)
                Dim value As Object = setting.GetValue(NotDLL.My_Settings, Nothing)
                ' CType gives "True" or "False" for Boolean, which is what SetValue's "False" test
                ' expects; integers become plain digits, and a Double such as 1.4 may come out as
                ' "1,4" under a culture that uses a comma.
                xmlWriter.WriteElementString("value", CType(value, String))
                ' A type such as System.Int32 is stored as "Int32" after dropping the 7 characters
                ' of "System.", so it matches the StartsWith("Int") test in SetValue; types
                ' outside System keep their full name and fall into SetValue's last branch.
                Dim typeString As String = setting.PropertyType.ToString()
                If typeString.StartsWith("System.") Then
                    typeString = typeString.Substring(7)
                End If
                xmlWriter.WriteElementString("type", typeString)
                xmlWriter.WriteEndElement()
            Next
            xmlWriter.WriteEndElement()
            xmlWriter.WriteEndDocument()
        End Using

    End Sub

    ''' <summary>
    ''' Shared state between the two readers and SetValue: a caller must set all three before
    ''' calling SetValue, which reads them instead of taking parameters.
    ''' </summary>
    Dim Setting_name As String
    Dim Setting_Type As String
    Dim Setting_value As String

    ''' <summary>
    ''' Reads CONFIG.XML from the folder Save uses and applies each entry whose name matches a
    ''' property; if the file is absent, the work goes to Load_from_StrongName instead.
    ''' </summary>
    Public Sub Load()
        Try
            Dim Partial_FOLDER As String = System.IO.Path.GetFileNameWithoutExtension(Assembly.GetExecutingAssembly.Location)
            ' Save builds its folder from the file name too, so CONFIG.XML is found in the same
            ' folder.
            Dim Full_FOLDER As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\" & Partial_FOLDER & ".exe\CONFIG.XML"
            ' A missing CONFIG.XML is the normal first-run case, so the user configuration files
            ' are tried instead, and nothing below runs.
            If Not System.IO.File.Exists(Full_FOLDER) Then
                Load_from_StrongName()
                Exit Sub
            End If
            Dim settingsDoc As New System.Xml.XmlDocument
            settingsDoc.Load(Full_FOLDER)
            ' GetElementsByTagName searches the whole document, so setting elements are found
            ' whatever the root element is called.
            Dim nodes As XmlNodeList = settingsDoc.GetElementsByTagName("setting")
            For Each Node As XmlNode In nodes
                ' SelectSingleNode returns Nothing when a child is missing, so a setting without a
                ' name, type or value element throws here; the Catch then ends the whole loop, and
                ' entries already applied stay while later ones are not read.
                Setting_name = Node.SelectSingleNode("name").InnerText
                Setting_Type = Node.SelectSingleNode("type").InnerText
                Setting_value = Node.SelectSingleNode("value").InnerText
                ' Entries whose name has no property, or differs only in letter case, are skipped
                ' without error.
                If Not NotDLL.My_Settings.GetType().GetProperty(Setting_name) Is Nothing Then
                    SetValue()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Converts Setting_value according to the text in Setting_Type and assigns it to the property
    ''' named by Setting_name. Under Load the type text comes from the file; under
    ''' Load_from_StrongName it comes from the property itself. A failed conversion or assignment
    ''' goes to the Catch instead of reaching the caller.
    ''' </summary>
    Private Sub SetValue()
        Dim prop As PropertyInfo = NotDLL.My_Settings.GetType().GetProperty(Setting_name)
        Try
            If Setting_Type = "String" Then
                prop.SetValue(NotDLL.My_Settings, Setting_value, Nothing)
            ElseIf Setting_Type = "Boolean" Then
                ' Only the exact text "False" gives False; "false", "0" or an empty value all give
                ' True.
                If Setting_value = "False" Then
                    prop.SetValue(NotDLL.My_Settings, False, Nothing)
                Else
                    prop.SetValue(NotDLL.My_Settings, True, Nothing)
                End If
            ElseIf Setting_Type.StartsWith("Int") Then
                prop.SetValue(NotDLL.My_Settings, CInt(Setting_value), Nothing)
            ElseIf Setting_Type = "Double" Then
                ' The Double text goes through DecP rather than CDbl, and any exception it raises
                ' takes the same Catch path.
                prop.SetValue(NotDLL.My_Settings, DecP(Setting_value), Nothing)
            Else
                ' Unknown type names store the raw text; this only succeeds for a String property,
                ' and for any other property the assignment throws into the Catch.
                prop.SetValue(NotDLL.My_Settings, Setting_value, Nothing)
            End If
        Catch ex As Exception
            ' The text "1" can be assigned only to a String property. Any other type keeps its
            ' current value.
            If prop.PropertyType Is GetType(String) Then
                prop.SetValue(NotDLL.My_Settings, "1", Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads settings from the local or roaming user configuration file, whichever was written more
    ''' recently, when CONFIG.XML does not exist. Only children of the first PELNEDOR.My.MySettings
    ''' element whose name attribute matches a property are applied. Any failure is swallowed,
    ''' leaving earlier assignments in place.
    ''' </summary>
    Public Sub Load_from_StrongName()
        Try
            ' PerUserRoamingAndLocal gives the local user.config path and PerUserRoaming the
            ' roaming one; HasFile tells whether each file exists.
            Dim config1 As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.PerUserRoamingAndLocal)
            Dim config2 As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.PerUserRoaming)
            Dim localPath As String = ""
            Dim roamingPath As String = ""
            Dim data1 As Date
            Dim data2 As Date
            If config1.HasFile Then
                localPath = config1.FilePath
                data1 = File.GetLastWriteTime(localPath)
            End If
            If config2.HasFile Then
                roamingPath = config2.FilePath
                data2 = File.GetLastWriteTime(roamingPath)
            End If
            Dim CONFIG_NOTDLL As String
            If config1.HasFile And config2.HasFile Then
                ' DateDiff returns data1 minus data2 in seconds, so a positive result means the
                ' local file is newer: local at 10:00:05 and roaming at 10:00:00 gives 5 and picks
                ' local, while equal times give 0 and pick roaming.
                If DateDiff(DateInterval.Second, data2, data1) > 0 Then
                    CONFIG_NOTDLL = localPath
                Else
                    CONFIG_NOTDLL = roamingPath
                End If
            ElseIf config1.HasFile Then
                CONFIG_NOTDLL = localPath
            ElseIf config2.HasFile Then
                CONFIG_NOTDLL = roamingPath
            Else
                ' With neither file present there is nothing to read, so every setting keeps its
                ' current value.
                CONFIG_NOTDLL = ""
                Exit Sub
            End If
            Dim configDoc As New System.Xml.XmlDocument
            configDoc.Load(CONFIG_NOTDLL)
            Dim SETTINGS As XmlNode
            ' If the file has no PELNEDOR.My.MySettings element, Item(0) is Nothing and the next
            ' line throws into the Catch.
            SETTINGS = configDoc.GetElementsByTagName("PELNEDOR.My.MySettings").Item(0)
            If SETTINGS.HasChildNodes Then
                ' Walks the children by index.
                For i As Integer = 0 To SETTINGS.ChildNodes.Count - 1
                    Dim node As XmlNode = SETTINGS.ChildNodes(i)
                    ' Settings in user.config carry their name as an attribute and the text in a
                    ' value child element, unlike the name, type and value elements of CONFIG.XML.
                    ' Nodes without a name attribute, such as comments, are skipped.
                    If node.Attributes Is Nothing OrElse node.Attributes("name") Is Nothing Then
                        Continue For
                    End If
                    Setting_name = node.Attributes("name").Value
                    ' Names with no matching property here are skipped.
                    Dim prop As PropertyInfo = NotDLL.My_Settings.GetType().GetProperty(Setting_name)
                    If prop Is Nothing Then
                        Continue For
                    End If
                    ' user.config entries carry no type text, so the type comes from the property
                    ' itself; for example System.Boolean becomes "Boolean" and selects that branch
                    ' in SetValue.
                    Setting_Type = prop.PropertyType.ToString()
                    If Setting_Type.StartsWith("System.") Then
                        Setting_Type = Setting_Type.Substring(7)
                    End If
                    ' An entry with a name attribute but no value child throws here, and the Catch
                    ' stops reading the remaining entries.
                    Setting_value = node.SelectSingleNode("value").InnerText
                    If Not NotDLL.My_Settings.GetType().GetProperty(Setting_name) Is Nothing Then
                        SetValue()
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub VALORI_DA_My_Settings_VS()


    End Sub

End Class
