Imports System.ComponentModel
Imports System.Configuration.Install

''' <summary>
''' RunInstaller(True) lets the install tooling find and run this class as an installer.
''' </summary>
<RunInstaller(True)> Public Class DBCopy
    Inherits System.Configuration.Install.Installer

    Private components As System.ComponentModel.IContainer

    'Overrides to dispose the component list if required.
    ''' <summary>
    ''' Disposes all resources used.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub


    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub _
        InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    Public Sub New()
        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Override the OnBeforeInstall() event.
    Protected Overrides Sub OnBeforeInstall(ByVal savedState As System.Collections.IDictionary)

        MyBase.OnBeforeInstall(savedState)


        Dim origdb, olddb, newdb As String

        Dim virtualStore As String = _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + "\VirtualStore\Program Files\TorreRex\CleanersMate\Data\cleanersmate.mdb"

        ' The VirtualStore copy holds the user's writes redirected from Program Files, so when it
        ' exists it is used in place of the Program Files file.
        If System.IO.File.Exists(virtualStore) Then
            olddb = virtualStore
        Else
            olddb = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles) + "\TorreRex\CleanersMate\Data\cleanersmate.mdb"

        End If


        origdb = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + "\CleanersMate\Data\origdb.mdb"

        newdb = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + "\CleanersMate\Data\cleanersmate.mdb"

        ' The Data folder must exist before the copy, or File.Copy throws and the catch hides it.
        Create_Data_Folder(origdb)

        Try
            ' Copies only when there is an old database and no new one yet. The target is origdb,
            ' not newdb. If origdb already exists, the copy throws and that file is left
            ' unchanged.
            If System.IO.File.Exists(olddb) AndAlso Not System.IO.File.Exists(newdb) Then
                System.IO.File.Copy(olddb, origdb)
            End If
        Catch ex As Exception

        End Try


    End Sub
    Public Sub Create_Data_Folder(ByVal dbLocation As String)
        Try
            Dim strFolderPath As String = System.IO.Path.GetDirectoryName(dbLocation)
            If System.IO.Directory.Exists(strFolderPath) = False Then
                'Create folder in windows common application data folder
                System.IO.Directory.CreateDirectory(strFolderPath)
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
