' The example host's connection: user 1, the user options kept in a settings file, and the host's
' application object (Parent), which runs a plug-in's queries on the example's DataSet.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mellaria.GARVEREN.GARVERENParamsTypeLib
Imports Mellaria.GARVEREN.GARVERENTypeLibNET

Public Class HostConnect
    Implements ISAFConnect
    Public ReadOnly Data As DataSet
    Private ReadOnly mSettingsFile As String

    Public Sub New(settingsFile As String, data As DataSet)
        mSettingsFile = settingsFile
        Me.Data = data
    End Sub

    Public ReadOnly Property UserID As Integer = 1 Implements ISAFConnect.UserID

    ''' <summary>The example host is its own application object.</summary>
    Public ReadOnly Property Parent As Object Implements ISAFConnect.Parent
        Get
            Return Me
        End Get
    End Property

    Public Function GetUserOption(UserID As Integer, Section As String, Key As String, DefaultValue As Object, Flag As Boolean) As Object Implements ISAFConnect.GetUserOption
        Dim value As String = Nothing
        Return If(ReadSettings().TryGetValue(OptionName(UserID, Section, Key), value), value, DefaultValue)
    End Function

    Public Sub SetUserOption(UserID As Integer, Section As String, Key As String, Value As Object, Flag As Boolean) Implements ISAFConnect.SetUserOption
        Dim settings As Dictionary(Of String, String) = ReadSettings()
        settings(OptionName(UserID, Section, Key)) = CStr(Value)
        File.WriteAllLines(mSettingsFile, settings.Select(Function(setting) setting.Key & "=" & setting.Value))
    End Sub

    Private Shared Function OptionName(UserID As Integer, Section As String, Key As String) As String
        Return UserID & "/" & Section & "/" & Key
    End Function

    ''' <summary>The settings file: a line "user/section/key=value" an option.</summary>
    Private Function ReadSettings() As Dictionary(Of String, String)
        Dim settings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        If File.Exists(mSettingsFile) Then
            For Each line As String In File.ReadAllLines(mSettingsFile)
                Dim equals As Integer = line.IndexOf("="c)
                If equals > 0 Then settings(line.Substring(0, equals)) = line.Substring(equals + 1)
            Next
        End If
        Return settings
    End Function

    Public Function newISAFParams() As ISAFParams
        Return Mellaria.GARVEREN.VB6Helper.VB6Helper.CreateParams()
    End Function

    ''' <summary>
    ''' Runs "select top 1 EXPRESSION [as NAME] from TABLE where CONDITION" on the DataSet: the condition as
    ''' DataTable.Select takes it, the expression as a DataColumn expression; the first row or none.
    ''' </summary>
    Public Function InitObject(Sql As String, Parameter1 As String, Parameter2 As String, Parameter3 As String, RecordSetType As GARVERENRecordSetType) As ISAFObject
        Dim query As Match = Regex.Match(Sql, "^select top 1 (.+?)(?: as (\w+))? from (\w+) where (.+)$", RegexOptions.IgnoreCase)
        Dim table As DataTable = Data.Tables(query.Groups(3).Value).Copy()
        If query.Groups(2).Success Then table.Columns.Add(query.Groups(2).Value, GetType(String), query.Groups(1).Value)
        Return New HostRecordSet(Me, table.Select(query.Groups(4).Value).Take(1).ToArray())
    End Function
End Class
