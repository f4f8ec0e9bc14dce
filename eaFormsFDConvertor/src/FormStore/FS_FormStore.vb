Imports System.xml.serialization
Imports eaFormsFDConvertor.util
Imports eaFormsFDConvertor.FormDefinitions
Imports System.Collections.Specialized
Imports PririLia.velvivanLogger
Imports eaFormsFDConvertor.support
Imports eaFormsFDConvertor.velvivanObject
Imports eaFormsFDConvertor.FormDefinitions.FormDefinition
Imports eaFormsFDConvertor.ControlProperties
Imports System.Windows.Forms
Imports System.Drawing.Image
Imports System.Drawing.Imaging
Imports System.Xml

Namespace FormStore
    ''' <summary>
    ''' the form store holds and deals with the form definitions to allow save/load actions from XML
    ''' and read and write actions from the database repository
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class FS_FormStore
        'this class encompasses the form definition store - this is the store of form definitions that are shared between the design time and runtime tools

        'note that it is expected that the form store will be a singleton, not designed to be general purpose to load multiple collections of form definitions
        ' the objective is for the runtime use of the code to load a single form definition collection from XML
        ' the objective is also that the same design tool will then subsequently read/write the same form definition collection from the repository


        'this class deals with the I/O from either XMl or repository - and with the have the form store is updated in line with changes made to form definitions based on the data in the control definitions table - 
        ' whether executed as part of an import form definitions run, or executing in the change detail database of form (or control attributes)

        Public Enum Destination
            notset = 0
            RT = 1
            Design = 2
            Both = 3
        End Enum


        Friend Const MinFileLength = 4
        ''' <summary>
        ''' Both default names begin with a backslash so they can be appended straight onto a folder
        ''' path.
        ''' </summary>
        Friend Const DefaultRTFD = "\eaFormsRTFormDefinitionsLibrary.xml"
        Friend Const DefaultDFD = "\eaFormsDesignerFormDefinitionsLibrary.xml"

        Dim lastFilenameused As String = ""
        Public _SavingMessages As String = ""

        ''' <summary>
        ''' The save code writes its error messages into this shared instance's _SavingMessages and
        ''' calls its getRTScript, so it must be assigned before any save or export runs.
        ''' </summary>
        Public Shared RTFS As FS_FormStore

        Private Const SecretFileKey As String = "<secret-file-key>"

        'this is the list of forms - for RT load and DT use in a future release
        Dim _FS_Forms As New List(Of FormDefinition)

        'define the global feature functions - also set up local parameters for the current script
        Dim _RTPassword As String = ""

        Public Property RTPassword() As String
            Get
                Return _RTPassword
            End Get
            Set(ByVal value As String)
                _RTPassword = value
            End Set
        End Property

        Dim _FSFilename As String
        Public Property FSFilename() As String
            Get
                Return _FSFilename
            End Get
            Set(ByVal value As String)
                _FSFilename = value
            End Set
        End Property

        Dim _RTPWs As New StringCollection

        Public Property RTPWs() As StringCollection
            Get
                Return _RTPWs
            End Get
            Set(ByVal value As StringCollection)
                _RTPWs = value
            End Set
        End Property

        Dim _DefaultVBScript As String = ""

        Public Property DefaultVBScript() As String
            Get
                Return _DefaultVBScript
            End Get
            Set(ByVal value As String)
                _DefaultVBScript = value
            End Set
        End Property

        Dim _DefaultJScript As String = ""

        Public Property DefaultJScript() As String
            Get
                Return _DefaultJScript
            End Get
            Set(ByVal value As String)
                _DefaultJScript = value
            End Set
        End Property

        Const VBScript As String = "VBScript"
        Const JScript As String = "JScript"


        Friend Sub hello()
            write("FormStore loaded", VELVIVANLogLevel.Information, "")
        End Sub

        Friend Sub New()

        End Sub

        Friend Sub clear()
            If _FS_Forms Is Nothing Then
                'do nothing
            Else
                _FS_Forms.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Returns the live list, not a copy, so callers that add or remove forms change the store
        ''' itself.
        ''' </summary>
        Friend Function FDs() As List(Of FormDefinition)
            Return _FS_Forms
        End Function


        ''' <summary>
        ''' Matches on sessionID and replaces only the first match. Returns True whether or not any
        ''' form matched, and False only when an exception is raised.
        ''' </summary>
        Friend Function ReplaceFD(myFD As FormDefinition) As Boolean
            Try
                Dim i As Integer
                For i = 0 To _FS_Forms.Count - 1
                    If _FS_Forms.Item(i).sessionID = myFD.sessionID Then
                        _FS_Forms.Item(i) = myFD
                        Exit For
                    End If
                Next
                Return True
            Catch ex As Exception
                reportException(ex.ToString, "")
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Shared by every instance and also advanced by the XML loader, so session IDs stay unique
        ''' for the whole process and are not reused after a delete.
        ''' </summary>
        Private Shared SessionID As Integer = 0

        ''' <summary>
        ''' Gives the form a fresh session ID and stamps it onto each of its controls before adding
        ''' it. The passed form is changed in place.
        ''' </summary>
        Friend Function AddNewFD(myFD As FormDefinition) As Boolean
            Try
                SessionID = SessionID + 1
                myFD.sessionID = SessionID
                For Each myControl As eaFormsFDConvertor.OldFormDefinitions.ControlDefinition In myFD.Controls
                    myControl.FormID = SessionID
                Next
                _FS_Forms.Add(myFD)
                Return True
            Catch ex As Exception
                reportException("AddNewFD", ex.ToString)
            End Try
            Return False
        End Function

        Friend Function DeleteFD(myFD As FormDefinition) As Boolean
            Try
                For Each Fd As FormDefinition In _FS_Forms
                    If myFD.sessionID = Fd.sessionID Then
                        ' Exit For straight after Remove is required, because carrying on the For
                        ' Each over a changed list throws.
                        _FS_Forms.Remove(Fd)
                        Exit For
                    End If
                Next
                ' Returns True even when no form had a matching sessionID.
                Return True
            Catch ex As Exception
                reportException("DeleteFD", ex.ToString)
            End Try
            Return False
        End Function

        ''' <summary>
        ''' The names are copied and sorted, with duplicates kept. Changing the returned list does
        ''' not touch the store.
        ''' </summary>
        Friend Function getListOfFDs() As List(Of String)
            Dim eaResult As New List(Of String)
            Try
                For Each myFD As FormDefinition In Me.FDs
                    eaResult.Add(myFD.Name)
                Next
                eaResult.Sort()
            Catch ex As Exception
                reportException(ex.ToString, "")
            End Try
            Return eaResult
        End Function
        ''' <summary>
        ''' Returns pScript unchanged when pIncludeDefaultScript is False. Otherwise the result is a
        ''' language line ("VBScript" or "JScript"), then the matching default script, then the
        ''' design time script.
        ''' </summary>
        Public Function getRTScript(ByVal pScript As String, pIncludeDefaultScript As Boolean) As String
            Try
                'this routine is used to provide the appropriate script (javascript or vbscript) to the runtime script processor from design time script which also holds the script necessary at design time
                'the difference is that a design, the script implicitly handles the xeaf object, the forms collection, and the form and control objects.  The xeaf object handles logging and form calls
                'the forms collection is the collection of the forms, and the form and control objects are for the current form.
                'To provide these at runtime requires the use of script that can use these implicitly
                'The portion of the design time script that provides these functions is held in default script.
                If pIncludeDefaultScript = False Then
                    Return pScript
                End If

                ' A script whose first line names neither language is treated as VBScript and kept
                ' whole.
                Dim RTScript As String = VBScript
                Dim newscript As String
                Dim dtscript As String = pScript
                'first check whether the design time script matches the runtime script language
                If Strings.Left(pScript, 7) = JScript Then
                    RTScript = JScript
                    ' InStr is 1-based. Right keeps everything after position i, so the cut runs
                    ' through the first newline character. With no newline, i is 0 and nothing is
                    ' cut.
                    Dim i As Integer = InStr(dtscript, Environment.NewLine)
                    dtscript = Strings.Right(dtscript, Len(dtscript) - i)
                ElseIf Strings.Left(pScript, 8) = VBScript Then
                    RTScript = VBScript
                    Dim i As Integer = InStr(dtscript, Environment.NewLine)
                    dtscript = Strings.Right(dtscript, Len(dtscript) - i)
                End If

                newscript = RTScript & vbCrLf
                'and then append the RT default script from global values - and then the design time script.
                If RTScript = VBScript Then
                    newscript = newscript & DefaultVBScript & vbCrLf & dtscript
                ElseIf RTScript = JScript Then
                    newscript = newscript & DefaultJScript & vbCrLf & dtscript
                End If

                Return newscript
            Catch ex As Exception
                reportException(ex.ToString, "")
            End Try
            ' Returns "" only when an exception occurred.
            Return ""
        End Function

    End Class
End Namespace
