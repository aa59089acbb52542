Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D

Imports TORTERIO
Imports TORTERIO.TORTERIO2DEngine
Imports TORTERIO.SharedStructures
Imports TORTERIO.XMLStructure
Imports RKVView.BLL

''' <summary>
''' Diese Klasse stellt das Plugin "Eigenschaftenfärbung" dar.
''' </summary>
<TORTERIO.PlugInLib.PlugInInfo("Eigenschaftenfärbung", True, "Färben nach Eigenschaften.")>
Partial Public Class PropertyColoring
    Inherits TORTERIO.PlugInLib.AbstractPlugInUC

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is only created once the designer adds a component, so it can be Nothing
        ' here. It is touched only when disposing is True, because managed objects must not be
        ' used on the finalizer path.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This runs whether or not disposing is set, so the base control always releases its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer


    Private m_DataSource As TORTERIODataSource
    ''' <summary>
    ''' The Dictionary indexer throws KeyNotFoundException for a missing key at either level, so
    ''' look up with ContainsKey or TryGetValue first.
    ''' </summary>
    Private m_CollectedData As Dictionary(Of String, Dictionary(Of String, PropertyValue))
    Private m_Cats() As String  ' Cache der Kategorien
    Private m_Properties As DataTable
    ''' <summary>
    ''' A Hashtable returns Nothing for a missing key instead of throwing, and its values come back
    ''' as Object and need a cast.
    ''' </summary>
    Private m_PropertiesKey As Hashtable

    ''' <summary>
    ''' Calling Add with a key that already exists throws ArgumentException, while assigning through
    ''' the indexer overwrites the old row.
    ''' </summary>
    Private m_UsedColors As Dictionary(Of String, DataRow)
    ''' <summary>
    ''' A Public Const is copied into referencing assemblies when they are built, so changing this
    ''' text means rebuilding those assemblies too.
    ''' </summary>
    Public Const ProvidedName As String = "PropertyColor"


    Private m_LegendConfig As FConfigLegend

    ''' <summary>
    ''' A HashSet keeps each string once. Adding an existing value returns False and leaves the set
    ''' unchanged.
    ''' </summary>
    Private m_DifferentPropertyValues As Dictionary(Of String, Dictionary(Of String, HashSet(Of String)))

    Private m_HatchStyles As DataTable
    ''' <summary>
    ''' The handler that CollectedDataChanged invokes on the UI thread.
    ''' </summary>
    Private CollectedDataChangedEvent As EventHandler
    Private m_PreviousSelected As List(Of DataGridViewCell)

End Class
