Imports System.Xml
Imports System.Xml.Schema
Imports System.IO

''' <summary>
''' Validates one file per call: CheckFile builds the schema collection and calls load, whose reader
''' raises events into the handler below, and the results stay in the fields until the next load.
''' </summary>
Public Class XMLValidator

    Public Enum SchemaError
        OK
        Failed
        Installation
    End Enum

    Private WithEvents mReader As XmlValidatingReader
    Private mDoc As XmlDocument
    Private mValid As Boolean = True
    Private mMessage As String = ""
    Private mNoMsgs As Integer = 0

    ''' <summary>
    ''' Resets all result fields first, so a reused instance reports only this file; any exception,
    ''' including the XMLError raised by the handler, is caught here and appended to Message.
    ''' </summary>
    Public Sub load(ByVal FileName As String, ByVal Schemas As XmlSchemaCollection)

        Try
            mValid = True
            mMessage = ""
            mNoMsgs = 0

            mDoc = New XmlDocument()
            mReader = New XmlValidatingReader(New XmlTextReader(FileName))
            ' Under Mono a validating reader without a resolver applies no schema, so it keeps one.
            mReader.ValidationType = ValidationType.Schema
            mReader.Schemas.Add(Schemas)
            mDoc.Load(mReader)
        Catch ex As Exception
            mValid = False
            mMessage &= ex.Message & vbCrLf
        End Try
        mReader.Close()
    End Sub

    Private Sub mReader_ValidationEventHandler(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs) Handles mReader.ValidationEventHandler

        ' The sixth error throws out of mDoc.Load into load's Catch, so Message ends with Error[1]
        ' to Error[5] and then the abort text.
        If mNoMsgs >= 5 Then Throw New XMLError("More than five errors in XML")

        mNoMsgs += 1
        ' Str puts a leading space before positive numbers, so Trim turns " 3" into "3".
        mMessage &= vbCrLf & "Error[" & Trim(Str(mNoMsgs)) & "]" & e.Message
        LogFile.Write("XML Error Message " & e.Message)
        mValid = False

    End Sub

    Public ReadOnly Property Document() As XmlDocument
        Get
            Return mDoc
        End Get
    End Property

    Public ReadOnly Property Valid() As Boolean
        Get
            Return mValid
        End Get
    End Property

    Public ReadOnly Property Message() As String
        Get
            Return mMessage
        End Get
    End Property
    ''' <summary>
    ''' Only an exception escaping here, such as an unreadable schema file in s.Add, yields
    ''' Installation; load's own failures yield Failed.
    ''' </summary>
    Public Function CheckFile(ByVal Filename As String, ByVal SchemaName As String, ByVal SchemaFile As String) As SchemaError
        Try
            LogFile.Write("XML Validation Files: " & Filename & ", " & SchemaName & ", " & SchemaFile)
            Dim s As New XmlSchemaCollection()
            s.Add(SchemaName, SchemaFile)
            load(Filename, s)
            If Not Valid Then
                LogFile.Write("XML Input file Error")
                Return SchemaError.Failed
            Else
                LogFile.Write("XML Input file is CORRECT")
                Return SchemaError.OK
            End If
        Catch ex As Exception
            LogFile.Write("XML Installation Error")
            LogFile.Write("Error - " & ex.Message)
            Return SchemaError.Installation
        End Try

    End Function
End Class
Friend Class XMLError
    Inherits ApplicationException
    Public Sub New(ByVal Msg As String)
        MyBase.New(Msg)
    End Sub
End Class
