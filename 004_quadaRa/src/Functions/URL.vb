Imports quadaRa.Forms
Namespace Functions
''' <summary>
''' Converts between absolute Windows paths and relative, forward-slash links; links beginning with
''' http:, https:, ftp: or mailto: are passed through untouched.
''' </summary>
Public Class URL

    ''' <summary>
    ''' Rewrites FullURL in place to a relative link and returns True; it returns False, leaving
    ''' FullURL unchanged, only when BaseDir is empty.
    ''' </summary>
    Public Shared Function ToRelAddrOK( _
                        ByRef FullURL As String, _
                        ByVal BaseDir As String) As Boolean
        If BaseDir = "" Then Return False
        If LCase(Mid(FullURL, 1, 5)) = "http:" Then Return True
        If LCase(Mid(FullURL, 1, 6)) = "https:" Then Return True
        If LCase(Mid(FullURL, 1, 4)) = "ftp:" Then Return True
        If LCase(Mid(FullURL, 1, 7)) = "mailto:" Then Return True
        If InStr(FullURL, ":", CompareMethod.Text) = 0 And Not ConvertForwardSlash(FullURL).StartsWith("\") Then Return True
        FullURL = ToRelAddr(FullURL, BaseDir)
        Return True
    End Function

    Public Shared Function isExternal(ByVal Url As String) As Boolean
        If LCase(Mid(Url, 1, 5)) = "http:" Then Return True
        If LCase(Mid(Url, 1, 6)) = "https:" Then Return True
        If LCase(Mid(Url, 1, 4)) = "ftp:" Then Return True
        If LCase(Mid(Url, 1, 7)) = "mailto:" Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Makes FullURL relative to BaseDir, both absolute paths. A missing base, or a FullURL without
    ''' a drive colon or a leading root slash, is reported through Msg.FatalErrMsg and gives "".
    ''' </summary>
    Public Shared Function ToRelAddr(ByVal FullURL As String, _
                               ByVal BaseDir As String) As String
        If BaseDir = "" Then
            Try
                ' Throwing fills StackTrace and TargetSite, which FatalErrMsg reads.
                Throw New Exception("No Base defined for URL =" & FullURL)
            Catch ex As Exception
                Msg.FatalErrMsg(ex)
                Return ""
            End Try
        End If
        If FullURL = "" Then Return ""
        If BaseDir = "" Then Return FullURL
        FullURL = ConvertForwardSlash(FullURL)
        BaseDir = ConvertForwardSlash(BaseDir)

        If LCase(Mid(FullURL, 1, 5)) = "http:" Then Return FullURL
        If LCase(Mid(FullURL, 1, 6)) = "https:" Then Return FullURL
        If LCase(Mid(FullURL, 1, 4)) = "ftp:" Then Return FullURL
        If LCase(Mid(FullURL, 1, 7)) = "mailto:" Then Return FullURL

        If InStr(FullURL, ":", CompareMethod.Text) = 0 And Not FullURL.StartsWith("\") Then
            Try
                Throw New Exception( _
                 "Full URL does not contain a Drive reference FullURL=" & FullURL)
            Catch ex As Exception
                Msg.FatalErrMsg(ex)
                Return ""
            End Try
        End If

        Dim ix As Integer
        Dim BaseIX As Integer
        Dim BasePiece As String
        Dim URLPiece As String
        Dim URL As String

        ' Walks BaseDir one backslash-ended folder at a time: a folder matching the front of URL
        ' is cut from URL, otherwise "../" is prepended. E.g. base "C:\site\docs\" and URL
        ' "C:\site\img\a.png": "C:\" and "site\" match, "docs\" does not, giving "../img/a.png".
        URL = FullURL
        ' Only folders ending in a backslash are walked, so a BaseDir without a trailing "\" has
        ' its last folder ignored.
        BaseIX = InStr(1, BaseDir, "\", CompareMethod.Text)
        While BaseIX > 0
            BasePiece = Mid(BaseDir, 1, BaseIX)
            ix = InStr(1, URL, "\", CompareMethod.Text)
            URLPiece = ""
            If ix > 0 Then URLPiece = Mid(URL, 1, ix)

            If StrComp(URLPiece, BasePiece, CompareMethod.Text) <> 0 Then
                If ix > 0 Then
                    URL = "../" & Mid(URL, 1, ix - 1) & "/" & Mid(URL, ix + 1)
                Else
                    URL = "../" & URL
                End If
                BaseDir = Mid(BaseDir, BaseIX + 1)
            Else
                URL = Mid(URL, ix + 1)
                BaseDir = Mid(BaseDir, BaseIX + 1)
            End If

            BaseIX = InStr(1, BaseDir, "\", CompareMethod.Text)
        End While
        ' Any backslashes still left become "/", so the link uses web separators.
        Return ConvertBackSlash(URL)
    End Function

    Public Shared Function ConvertBackSlash(ByVal Name As String) As String
        Return Replace(Name, "\", "/", 1, -1, CompareMethod.Text)
    End Function

    Public Shared Function ConvertForwardSlash(ByVal Name As String) As String
        Return Replace(Name, "/", "\", 1, -1, CompareMethod.Text)
    End Function

    ''' <summary>
    ''' Returns one "..\" per folder of Base's directory below WebSite, e.g. WebSite "C:\site\" with
    ''' Base "C:\site\docs\page.htm" gives "..\". If Base is blank, lacks a backslash or does not
    ''' start with WebSite, WebSite itself is returned.
    ''' </summary>
    Public Shared Function DirOffset(ByRef WebSite As String, _
                                     ByVal Base As String) As String
        Dim Result As String
        Dim ix As Integer
        Dim pos1 As Integer
        Dim RelAddr As String
        Result = WebSite
        If Trim(Base) <> "" _
            AndAlso WebSite <> "" _
                AndAlso StrComp(Mid(Base, 1, Len(WebSite)), WebSite, CompareMethod.Text) = 0 Then
            pos1 = InStrRev(Base, "\", , CompareMethod.Text)
            If pos1 <> 0 Then
                RelAddr = Mid(Base, 1, pos1)
                RelAddr = Mid(RelAddr, Len(WebSite) + 1)

                Result = ""
                ix = InStr(1, RelAddr, "\", CompareMethod.Text)
                While ix > 0
                    Result &= "..\"
                    ix = InStr(ix + 1, RelAddr, "\", CompareMethod.Text)
                End While
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' For a relative Base, returns Filename's folder moved up once per leading "..\" in Base: Base
    ''' "..\..\" with Filename "C:\a\b\c\x.htm" gives "C:\a\". Otherwise Base is returned as passed.
    ''' </summary>
    Public Shared Function DirOffsetRead( _
                        ByRef Base As String, _
                        ByVal Filename As String) As String
        Dim pos As Integer
        Dim dirPos As Integer
        Dim tmp As String
        Dim offsetAct As String

        Dim dirOffset As String
        dirOffset = Base

        ' relative dir
        If InStr(1, Base, ":", CompareMethod.Text) <= 0 _
            AndAlso Left(Base, 1) <> "\" AndAlso Left(Base, 1) <> "/" _
            AndAlso Trim(Filename) <> "" Then

            ' Base is ByRef, so the caller's copy also receives backslashes here.
            Base = Replace(Base, "/", "\")
            Filename = Replace(Filename, "/", "\")
            ' uplevel when *.htm in one dir up : every down pars up in *.htm-path
            pos = InStrRev(Filename, "\", , CompareMethod.Text)
            If pos <> 0 Then

                ' files path
                tmp = Mid(Filename, 1, pos)
                ' actual
                pos = 1
                offsetAct = Mid(Base, pos, 3)
                While offsetAct = "..\"
                    ' Searching from Len(tmp) - 1 skips tmp's trailing backslash, so each pass
                    ' drops exactly one folder.
                    dirPos = InStrRev(tmp, "\", Len(tmp) - 1, CompareMethod.Text)
                    tmp = Mid(tmp, 1, dirPos)
                    pos += 3
                    offsetAct = Mid(Base, pos, 3)
                End While
                dirOffset = tmp
            End If
        End If

        Return dirOffset
    End Function

    ''' <summary>
    ''' Resolves RelAddr against the folder of the file named by Base, climbing one folder per
    ''' leading "../" or "..\": Base "C:\site\docs\page.htm" with "../img/a.png" gives
    ''' "C:\site\img\a.png". External links are returned unchanged.
    ''' </summary>
    Public Shared Function RelToFull(ByVal Base As String, ByVal RelAddr As String) As String
        Dim pos1 As Integer
        Dim RelPath As String
        Dim PathPart As String
        If LCase(Mid(RelAddr, 1, 5)) = "http:" Then Return RelAddr
        If LCase(Mid(RelAddr, 1, 6)) = "https:" Then Return RelAddr
        If LCase(Mid(RelAddr, 1, 4)) = "ftp:" Then Return RelAddr
        If LCase(Mid(RelAddr, 1, 7)) = "mailto:" Then Return RelAddr

        RelToFull = Base
        Base = Replace(Base, "/", "\")
        Base = BaseFromFullName(Base)
        RelPath = Replace(RelAddr, "/", "\")
        PathPart = Mid(RelPath, 1, 3)
        While PathPart = "..\"
            pos1 = InStrRev(Base, "\", Len(Base) - 1, CompareMethod.Text)
            Base = Mid(Base, 1, pos1)
            RelPath = Mid(RelPath, 4)
            PathPart = Mid(RelPath, 1, 3)
        End While
        RelToFull = Base & RelPath
    End Function

    ''' <summary>
    ''' Returns FullName up to and including its last backslash, e.g. "C:\a\b.htm" gives "C:\a\";
    ''' with no backslash the name is returned whole.
    ''' </summary>
    Public Shared Function BaseFromFullName(ByVal FullName As String) As String
        Dim pos1 As Integer
        Dim Result As String
        pos1 = InStrRev(FullName, "\", , CompareMethod.Text)

        If pos1 = 0 Then Return FullName
        Result = Mid(FullName, 1, pos1)
        Return Result
    End Function

End Class
End Namespace
