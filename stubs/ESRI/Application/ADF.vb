' Stand-in for the host's ESRI.ArcGIS.ADF.BaseClasses and ESRI.ArcGIS.ADF.CATIDs: base command, toolbar and menu classes, and command registration.
Imports ESRI.ArcGIS.SystemUI

Namespace ESRI.ArcGIS.ADF.BaseClasses

    ''' <summary>Base of a command: keeps caption, category, message, tooltip, name, enabled and bitmap as the derived class sets them.</summary>
    Public MustInherit Class BaseCommand
        Implements ICommand

        Protected m_bitmap As System.Drawing.Bitmap
        Protected m_caption As String = ""
        Protected m_category As String = ""
        Protected m_message As String = ""
        Protected m_toolTip As String = ""
        Protected m_name As String = ""
        Protected m_enabled As Boolean = True

        Public Overridable ReadOnly Property Caption As String Implements ICommand.Caption
            Get
                Return m_caption
            End Get
        End Property
        Public Overridable ReadOnly Property Category As String Implements ICommand.Category
            Get
                Return m_category
            End Get
        End Property
        Public Overridable ReadOnly Property Message As String Implements ICommand.Message
            Get
                Return m_message
            End Get
        End Property
        Public Overridable ReadOnly Property Tooltip As String Implements ICommand.Tooltip
            Get
                Return m_toolTip
            End Get
        End Property
        Public Overridable ReadOnly Property Name As String Implements ICommand.Name
            Get
                Return m_name
            End Get
        End Property
        Public Overridable ReadOnly Property Enabled As Boolean Implements ICommand.Enabled
            Get
                Return m_enabled
            End Get
        End Property
        ''' <summary>The command's image as set in m_bitmap, or Nothing.</summary>
        Public Overridable ReadOnly Property Bitmap As System.Drawing.Bitmap Implements ICommand.Bitmap
            Get
                Return m_bitmap
            End Get
        End Property

        Public MustOverride Sub OnCreate(hook As Object) Implements ICommand.OnCreate
        Public Overridable Sub OnClick() Implements ICommand.OnClick
        End Sub
    End Class

    ''' <summary>Base of a command bar: the item IDs added, each with whether a group begins at it.</summary>
    Public MustInherit Class BaseCommandBar
        Private _beginGroup As Boolean
        ''' <summary>The items in order: the command's ID and whether a group begins before it.</summary>
        Public ReadOnly Property Items As New List(Of KeyValuePair(Of String, Boolean))

        Public Sub AddItem(itemID As String)
            Items.Add(New KeyValuePair(Of String, Boolean)(itemID, _beginGroup))
            _beginGroup = False
        End Sub
        ''' <summary>The next item added begins a new group.</summary>
        Public Sub BeginGroup()
            _beginGroup = True
        End Sub
        Public MustOverride ReadOnly Property Caption As String
        Public MustOverride ReadOnly Property Name As String
    End Class

    Public MustInherit Class BaseToolbar
        Inherits BaseCommandBar
    End Class

    Public MustInherit Class BaseMenu
        Inherits BaseCommandBar
    End Class

End Namespace

Namespace ESRI.ArcGIS.ADF.CATIDs

    ''' <summary>Keeps the registry keys registered in each component category.</summary>
    Public MustInherit Class ComponentCategory
        Private Shared ReadOnly _keys As New Dictionary(Of String, HashSet(Of String))
        Protected Shared Sub Add(category As String, regKey As String)
            SyncLock _keys
                If Not _keys.ContainsKey(category) Then _keys(category) = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                _keys(category).Add(regKey)
            End SyncLock
        End Sub
        Protected Shared Sub Remove(category As String, regKey As String)
            SyncLock _keys
                If _keys.ContainsKey(category) Then _keys(category).Remove(regKey)
            End SyncLock
        End Sub
        ''' <summary>The keys registered in the category.</summary>
        Public Shared Function Registered(category As String) As String()
            SyncLock _keys
                If Not _keys.ContainsKey(category) Then Return New String() {}
                Return _keys(category).ToArray()
            End SyncLock
        End Function
    End Class

    ''' <summary>The category named after its class T: registers and unregisters keys in it.</summary>
    Public MustInherit Class ComponentCategory(Of T)
        Inherits ComponentCategory
        Public Shared Sub Register(regKey As String)
            Add(GetType(T).Name, regKey)
        End Sub
        Public Shared Sub Unregister(regKey As String)
            Remove(GetType(T).Name, regKey)
        End Sub
    End Class

    ''' <summary>The category of the map application's commands.</summary>
    Public NotInheritable Class MxCommands
        Inherits ComponentCategory(Of MxCommands)
    End Class

    ''' <summary>The category of the map application's toolbars and menus.</summary>
    Public NotInheritable Class MxCommandBars
        Inherits ComponentCategory(Of MxCommandBars)
    End Class


End Namespace
