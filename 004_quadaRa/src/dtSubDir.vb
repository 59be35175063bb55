Imports quadaRa.Functions.URL

Public Class dtSubDir
    Inherits dtType
    '
    Private m_subdir As String
    ''' <summary>
    ''' Shared, so all instances use one base directory, and each constructor call replaces it for
    ''' every existing instance.
    ''' </summary>
    Private Shared m_base As dtDirectory
    '
    Public Sub New(ByVal BaseDir As dtDirectory, ByVal subdir As String)
        MyBase.New()
        Value = subdir
        m_base = BaseDir
    End Sub
    '
    Public Property Value() As String
        Get
            Return m_subdir
        End Get
        Set(ByVal Value As String)
            ' Nothing becomes "". Otherwise the value is converted and one trailing and one
            ' leading backslash are removed, so "\docs\img\" becomes "docs\img".
            If Value = Nothing Then
                Value = ""
            Else
                Value = ConvertForwardSlash(Value)          '   Must adopt DOS Convetions for URL
                If Value.EndsWith("\") Then                 '   No trailing slash
                    Value = Mid(Value, 1, Len(Value) - 1)   '
                End If
                If Value.StartsWith("\") Then               '   No leading slash
                    Value = Mid(Value, 2)                   '
                End If
            End If
            m_subdir = Value
        End Set
    End Property
    '
    Public Shared Property Base() As String
        Get
            Return m_base.Value
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            m_base.Value = Value                        '   Must adopt DOS Convetions for URL
            If Not Value.EndsWith("\") Then Value &= "\"
        End Set
    End Property
    '
    Public Shared ReadOnly Property BaseDir() As dtDirectory
        Get
            Return m_base
        End Get
    End Property
    '
    Public ReadOnly Property Exists() As Boolean
        '
        Get
            Try
                ' Any exception from the check is reported as False.
                Exists = System.IO.Directory.Exists(m_base.Value & m_subdir)
            Catch
                Exists = False
            End Try
        End Get
        '
    End Property
    '
    Public ReadOnly Property IsWithinBase() As Boolean
        '
        Get
            ' Only a leading "..\" counts as leaving the base; the rest of the value is not
            ' resolved.
            If m_subdir.StartsWith("..\") Then
                Return False
            Else
                Return True
            End If
        End Get
        '
    End Property
    '
    Public ReadOnly Property FullAddr() As String
        '
        Get
            ' The base value and the subdirectory are joined with no separator added, so the base
            ' directory value must end with a backslash for the path to be valid. Exists joins
            ' them the same way.
            Return m_base.Value & m_subdir
        End Get
        '
    End Property
    '
    Public Overrides Function DataTypeDesc() As String
        Return "Sub Directory"
    End Function
    '
    Public Overrides ReadOnly Property ToString() As String
        '
        Get
            Return m_subdir
        End Get
        '
    End Property
    '
    Public Overrides WriteOnly Property ValueFromString() As String
        '
        Set(ByVal Value As String)
            ' Stores the text as given, skipping the slash handling that Value applies.
            m_subdir = Value
        End Set
        '
    End Property
    '
    Public Function RelOffset(ByVal NewBase As String) As String
        ' Passes the full address and the new base to ToRelAddr.
        Return ToRelAddr(FullAddr, NewBase)
    End Function
	End Class
