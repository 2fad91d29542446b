' Stores the details the scanner keeps for one file in a single mutable object: where the file is,
' its size, title and attribute flags, its archive context, and the record of any detection and
' the action taken on it. The class has no logic, validation or constructor. Each property reads
' and writes exactly one private field, so callers can set values in any order and read back
' exactly what they stored. Option Strict Off matters here, because it lets the attribute property
' convert implicitly between the enum and its Short field.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic


Public Class cFileInfo

    ''' <summary>
    ''' No constructor sets these fields, so until they are assigned, strings hold Nothing rather
    ''' than an empty string, numbers hold 0 and Booleans hold False. Callers must expect Nothing
    ''' from any string property that was never set.
    ''' </summary>
    Private varFileName As String
    Private varFilePath As String
    Private varFileSize As Double
    Private varFileTitle As String
    ''' <summary>
    ''' The attribute flags are kept as a Short even though FileAttr_Renamed exposes them as
    ''' FileAttribute. The attribute property converts between the two on each get and set.
    ''' </summary>
    Private varFileAttr As Short
    Private varZipFilePath As String
    Private varIsZipFile As Boolean
    Private varBackupZip As String
    Private varPackinName As String

    Private varSaveID As Short
    ''' <summary>
    ''' VirusID and VirusIDDet use separate fields, so setting one never changes the other.
    ''' </summary>
    Private varVirusID As String
    Private varVirusID_DET As String
    Private varVirusName As String
    Private varVirusType As String
    Private varVirusAlias As String
    Private varVirusWilds As String
    Private varVirusDamage As String
    Private varVirusDistrb As String
    Private varVirusCRC As String
    Private varVirusClean As String
    Private varVirusAction As String
    Private varVirusScan As Boolean
    Public Property VirusScan() As Boolean
        Get
            ' Each getter returns its value by assigning to the property's own name, the older
            ' Visual Basic form of Return. Renaming a property means updating that assignment too.
            VirusScan = varVirusScan
        End Get
        Set(ByVal value As Boolean)
            varVirusScan = value
        End Set
    End Property
    Public Property VirusAction() As String
        Get
            VirusAction = varVirusAction
        End Get
        Set(ByVal value As String)
            varVirusAction = value
        End Set
    End Property

    Public Property VirusClean() As String
        Get
            VirusClean = varVirusClean
        End Get
        Set(ByVal value As String)
            varVirusClean = value
        End Set
    End Property

    Public Property VirusID() As String
        Get
            VirusID = varVirusID
        End Get
        Set(ByVal value As String)
            varVirusID = value
        End Set
    End Property

    Public Property VirusIDDet() As String
        Get
            VirusIDDet = varVirusID_DET
        End Get
        Set(ByVal value As String)
            varVirusID_DET = value
        End Set
    End Property

    Public Property VirusName() As String
        Get
            VirusName = varVirusName
        End Get
        Set(ByVal value As String)
            varVirusName = value
        End Set
    End Property

    ''' <summary>
    ''' The public name VirusPakin is backed by varPackinName. Search for either spelling when
    ''' tracing where this value is used.
    ''' </summary>
    Public Property VirusPakin() As String
        Get
            VirusPakin = varPackinName
        End Get
        Set(ByVal value As String)
            varPackinName = value
        End Set
    End Property

    Public Property VirusSaveID() As Short
        Get
            VirusSaveID = varSaveID
        End Get
        Set(ByVal value As Short)
            varSaveID = value
        End Set
    End Property
    Public Property VirusType() As String
        Get
            VirusType = varVirusType
        End Get
        Set(ByVal value As String)
            varVirusType = value
        End Set
    End Property

    Public Property VirusAlias() As String
        Get
            VirusAlias = varVirusAlias
        End Get
        Set(ByVal value As String)
            varVirusAlias = value
        End Set
    End Property
    Public Property VirusWilds() As String
        Get
            VirusWilds = varVirusWilds
        End Get
        Set(ByVal value As String)
            varVirusWilds = value
        End Set
    End Property

    Public Property VirusDamage() As String
        Get
            VirusDamage = varVirusDamage
        End Get
        Set(ByVal value As String)
            varVirusDamage = value
        End Set
    End Property

    Public Property VirusDistrb() As String
        Get
            VirusDistrb = varVirusDistrb
        End Get
        Set(ByVal value As String)
            varVirusDistrb = value
        End Set
    End Property


    Public Property VirusCRC() As String
        Get
            VirusCRC = varVirusCRC
        End Get
        Set(ByVal value As String)
            varVirusCRC = value
        End Set
    End Property

    Public Property FileName() As String
        Get
            FileName = varFileName
        End Get
        Set(ByVal Value As String)
            varFileName = Value
        End Set
    End Property
    ''' <summary>
    ''' FileZipFile, FileZipPath and BackUpZip are independent fields. Setting the flag neither
    ''' requires nor fills in a path, so callers must keep them consistent themselves.
    ''' </summary>
    Public Property FileZipFile() As Boolean
        Get
            FileZipFile = varIsZipFile
        End Get
        Set(ByVal Value As Boolean)
            varIsZipFile = Value
        End Set
    End Property

    Public Property FileZipPath() As String
        Get
            FileZipPath = varZipFilePath
        End Get
        Set(ByVal Value As String)
            varZipFilePath = Value
        End Set
    End Property
    Public Property BackUpZip() As String
        Get
            BackUpZip = varBackupZip
        End Get
        Set(ByVal Value As String)
            varBackupZip = Value
        End Set
    End Property
    Public Property FilePath() As String
        Get
            FilePath = varFilePath
        End Get
        Set(ByVal Value As String)
            varFilePath = Value
        End Set
    End Property

    ''' <summary>
    ''' A Double holds the size, so it can carry byte counts well beyond the Integer range. A value
    ''' of 0 cannot tell an empty file from one whose size was never set.
    ''' </summary>
    Public Property FileSize() As Double
        Get
            FileSize = varFileSize
        End Get
        Set(ByVal Value As Double)
            varFileSize = Value
        End Set
    End Property

    Public Property FileTitle() As String
        Get
            FileTitle = varFileTitle
        End Get
        Set(ByVal Value As String)
            varFileTitle = Value
        End Set
    End Property
    Public Property FileAttr_Renamed() As FileAttribute
        Get
            ' The Short to FileAttribute widening happens implicitly here. With Option Strict On
            ' this line and the setter would need explicit CType conversions.
            FileAttr_Renamed = varFileAttr
        End Get
        Set(ByVal Value As FileAttribute)
            ' The narrowing from FileAttribute to Short is implicit. Combined flags such as
            ' ReadOnly Or Hidden (1 Or 2 = 3) are stored and returned unchanged.
            varFileAttr = Value
        End Set
    End Property
End Class
