' Stand-in for the host program's plug-in interface (TORTERIO.PlugInLib), its session service, its log
' and its sign-in service. The host program itself is not rebuilt: this is the plain part of it that
' loads a plug-in, routes queries between plug-ins and keeps session values.
Imports System.IO
Imports System.Reflection
Imports TORTERIO.TORTERIOCollections
Imports TORTERIO.XMLStructure

Namespace TORTERIO.PlugInLib

    <AttributeUsage(AttributeTargets.Class)>
    Public Class PlugInInfoAttribute
        Inherits Attribute
        Public ReadOnly Property Name As String
        Public ReadOnly Property Visible As Boolean
        Public ReadOnly Property Description As String
        Public Sub New(name As String, visible As Boolean, description As String)
            Me.Name = name
            Me.Visible = visible
            Me.Description = description
        End Sub
    End Class

    ''' <summary>Base of every plug-in control that the host shows beside a drawing.</summary>
    Public Class AbstractPlugInUC
        Inherits UserControl

        Public Property PlugInManager As PlugInManager = Global.TORTERIO.PlugInLib.PlugInManager.Instance

        Public Overridable Sub XMLDocChanged(CurrXMLDoc As XMLDocument.XMLDoc)
        End Sub
        Public Overridable Sub SelectedGraphElementsChanged(Elements As ISHHashArrayList)
        End Sub
        Public Overridable Function QueryInformation(Key As String, Queried As String, sender As String) As Object
            Return Nothing
        End Function
        Public Overridable Sub PublishInformation(Receiver As String, Sender As String, Key As String, Data As Object)
        End Sub
        Public Overridable Sub CollectedDataChanged(sender As Object)
        End Sub
    End Class

    Public Class SecPolicy
        Public Property GroupLevel As Integer
    End Class

    ''' <summary>Sign-in stand-in: every plug-in gets the group level of the signed-in user, a setting of the host.</summary>
    Public Class SecurityProvider
        Public Property GroupLevel As Integer = Integer.MaxValue
        Public Function GetInheritedSecPolicy(name As String) As SecPolicy
            Return New SecPolicy With {.GroupLevel = GroupLevel}
        End Function
    End Class

    Public Class PlugInManager
        Public Shared Property Instance As New PlugInManager
        Public Shared Property AppDataPath As String = Path.Combine(Path.GetTempPath(), "TORTERIO")

        Public ReadOnly Property SecurityProvider As New SecurityProvider
        Public ReadOnly Property PlugIns As New Dictionary(Of String, AbstractPlugInUC)
        ''' <summary>The drawing view that RefreshDWFView repaints; set by the host window.</summary>
        Public Property View As Control
        Public Event OpenDWF As EventHandler
        ''' <summary>Raised by ShowHelp; the host window shows the topic.</summary>
        Public Event HelpRequested(control As Control, topic As String)

        ''' <summary>Registers a plug-in under its type's full name, or under the name given.</summary>
        Public Sub RegisterPlugIn(plugIn As AbstractPlugInUC, Optional name As String = Nothing)
            plugIn.PlugInManager = Me
            PlugIns(If(name, plugIn.GetType().FullName)) = plugIn
        End Sub

        ''' <summary>Creates each class of the assembly that carries PlugInInfo and registers it.</summary>
        Public Function LoadPlugIns(assemblyFile As String) As List(Of AbstractPlugInUC)
            Dim result As New List(Of AbstractPlugInUC)
            For Each t As Type In Assembly.LoadFrom(assemblyFile).GetTypes()
                If t.GetCustomAttributes(GetType(PlugInInfoAttribute), False).Length > 0 Then
                    Dim plugIn = DirectCast(Activator.CreateInstance(t), AbstractPlugInUC)
                    RegisterPlugIn(plugIn)
                    result.Add(plugIn)
                End If
            Next
            Return result
        End Function

        Public Function QueryInformation(Key As String, Queried As String, sender As String) As Object
            If PlugIns.ContainsKey(Queried) Then Return PlugIns(Queried).QueryInformation(Key, Queried, sender)
            Return Nothing
        End Function

        ''' <summary>The host's notification that a drawing was opened: raises OpenDWF and tells every plug-in.</summary>
        Public Sub DocumentOpened(doc As XMLDocument.XMLDoc)
            XMLDocument.XMLDoc.CurrentXMLDoc = doc
            RaiseEvent OpenDWF(Me, EventArgs.Empty)
            For Each plugIn In PlugIns.Values.Distinct().ToList()
                plugIn.XMLDocChanged(doc)
            Next
            RefreshDWFView()
        End Sub

        Public Sub RefreshDWFView()
            If View IsNot Nothing Then View.Invalidate()
        End Sub

        Public Sub ShowHelp(control As Control, topic As String)
            RaiseEvent HelpRequested(control, topic)
        End Sub
    End Class
End Namespace

Namespace TORTERIO

    Public Class SessionValueChangedEventArgs
        Inherits EventArgs
        Public Property Sender As String
        Public Property Key As String
        Public Property NewValue As Object
    End Class

    ''' <summary>
    ''' Session values of the host. Every Set is raised to all listeners; the host keeps the values in a
    ''' file and replays them at the next start under its own sender name.
    ''' </summary>
    Public Class SessionService
        Public Const HostSender As String = "Host"
        Public Shared ReadOnly Property Values As New Dictionary(Of String, Object)
        Public Shared Event SessionValueChanged(sender As Object, e As SessionValueChangedEventArgs)

        Public Shared Sub [Set](sender As String, key As String, value As Object)
            Values(key) = value
            RaiseEvent SessionValueChanged(Nothing, New SessionValueChangedEventArgs With {.Sender = sender, .Key = key, .NewValue = value})
        End Sub

        ''' <summary>Writes the values as "key=value" lines.</summary>
        Public Shared Sub Save(file As String)
            IO.File.WriteAllLines(file, Values.Where(Function(kv) kv.Value IsNot Nothing).Select(Function(kv) kv.Key & "=" & Convert.ToString(kv.Value, Globalization.CultureInfo.InvariantCulture)))
        End Sub

        ''' <summary>Sets every value of a saved session again, in file order, as the host.</summary>
        Public Shared Sub Replay(file As String)
            If Not IO.File.Exists(file) Then Return
            For Each line In IO.File.ReadAllLines(file)
                Dim i = line.IndexOf("="c)
                If i > 0 Then [Set](HostSender, line.Substring(0, i), line.Substring(i + 1))
            Next
        End Sub
    End Class

    Public Class LogHandler
        Public Shared ReadOnly Property Entries As New List(Of String)

        Public Shared Sub LogError(source As Type, message As String, ex As Exception)
            Dim text = source.FullName & ": " & message & If(ex Is Nothing, "", " " & ex.ToString())
            Entries.Add(text)
            Console.Error.WriteLine(text)
        End Sub

        Public Shared Sub ShowError(source As Type, message As String, ex As Exception)
            LogError(source, message, ex)
            MessageBox.Show(message & If(ex Is Nothing, "", vbCrLf & ex.Message), source.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub
    End Class
End Namespace
