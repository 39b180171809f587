' Stand-in for the CRM host program (Act.UI): its main window with a menu bar, a top dock site,
' a navigation bar and nine views described by Menus.txt and Views.txt; it opens a plain-text
' users database, loads the plug-ins in <StartupPath>\Plugins, logs a user on and switches views.
Imports System.IO
Imports DevComponents.DotNetBar

Namespace Act.UI

    Public Interface IPlugin
        Sub OnLoad(ByVal App As ActApplication)
        Sub OnUnload()
    End Interface

    ''' <summary>The commands of the host's menu bar, one drop-down menu per category.</summary>
    Public Class MenuToolbarManager
        Public ReadOnly MenuBar As New MenuStrip
        Public ReadOnly Items As New SubItemsCollection(AddressOf Show)

        Private Sub Show(ByVal Item As BaseItem)
            Dim Menu As ToolStripMenuItem = Nothing
            For Each m As ToolStripMenuItem In MenuBar.Items
                If m.Text = Item.Category Then Menu = m
            Next
            If Menu Is Nothing Then
                Menu = New ToolStripMenuItem(Item.Category)
                MenuBar.Items.Add(Menu)
            End If
            Menu.DropDownItems.Add(Item.MenuItem)
        End Sub
    End Class

    Public Class ActApplication
        Inherits Form

        Public Event AfterLogon As EventHandler
        Public Event BeforeLogoff As EventHandler
        ''' <summary>Raised after CurrentViewName has changed to the view now shown.</summary>
        Public Event CurrentViewChanged As EventHandler

        Public ReadOnly Property MenuToolbarManager As New MenuToolbarManager
        Public ReadOnly Property ActFramework As New Act.Framework.ActFramework
        Public Property PADFileToOpen As String
        Public Property CurrentViewName As String = ""

        Private ReadOnly Plugins As New List(Of IPlugin)
        Private ReadOnly ViewLines As New List(Of String())
        Private ReadOnly ViewHost As New Panel With {.Name = "ViewHost", .Dock = DockStyle.Fill}
        Private Shared ReadOnly DataFolder As String = AppDomain.CurrentDomain.BaseDirectory

        Public Sub New()
            Text = "CRM host (stand-in)"
            Size = New Size(1000, 700)
            For Each sLine As String In File.ReadAllLines(Path.Combine(DataFolder, "Views.txt"))
                If Not sLine.StartsWith("#") Then ViewLines.Add(sLine.Split("|"c))
            Next
            Dim NavPanel As New Panel With {.Name = "NavigationBarPanel", .Dock = DockStyle.Left, .Width = 150}
            Dim TopDock As New DockSite With {.Name = "barTopDockSite", .Dock = DockStyle.Top, .Height = 28}
            Controls.Add(ViewHost)
            Controls.Add(NavPanel)
            Controls.Add(TopDock)
            Controls.Add(MenuToolbarManager.MenuBar)
            MainMenuStrip = MenuToolbarManager.MenuBar
            Build(NavPanel)
            Build(TopDock)
            For Each sLine As String In File.ReadAllLines(Path.Combine(DataFolder, "Menus.txt"))
                Dim f() As String = sLine.Split("|"c)
                If f.Length = 3 AndAlso Not sLine.StartsWith("#") Then MenuToolbarManager.Items.Add(New BaseItem(f(1), f(2), f(0)))
            Next
        End Sub

        Public Sub OpenDatabase(ByVal DatabaseFile As String)
            ActFramework.Open(DatabaseFile)
            PADFileToOpen = DatabaseFile
        End Sub

        ''' <summary>Creates each public IPlugin class of every DLL in the Plugins folder.</summary>
        Public Sub LoadPlugins()
            Dim sFolder As String = Path.Combine(Application.StartupPath, "Plugins")
            If Not Directory.Exists(sFolder) Then Exit Sub
            For Each sFile As String In Directory.GetFiles(sFolder, "*.dll")
                For Each t As Type In Reflection.Assembly.LoadFrom(sFile).GetExportedTypes
                    If GetType(IPlugin).IsAssignableFrom(t) AndAlso Not t.IsAbstract Then LoadPlugin(CType(Activator.CreateInstance(t), IPlugin))
                Next
            Next
        End Sub

        Public Sub LoadPlugin(ByVal Plugin As IPlugin)
            Plugins.Add(Plugin)
            Plugin.OnLoad(Me)
        End Sub

        ''' <summary>Logs on the user of that log-on name (the first user when empty) in the contact detail view.</summary>
        Public Sub LogOn(ByVal UserLogOn As String)
            For Each u As Act.Framework.Users.User In ActFramework.GetUsers
                If UserLogOn = "" OrElse String.Compare(u.UserLogOn, UserLogOn, True) = 0 Then
                    ActFramework.CurrentUser = u
                    Exit For
                End If
            Next
            Text = "CRM host (stand-in) - " & ActFramework.CurrentUser.DisplayName
            ShowView("Act.UI.IContactDetailView")
            RaiseEvent AfterLogon(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Builds the view afresh, as the host does each time a view is shown.</summary>
        Public Sub ShowView(ByVal ViewName As String)
            For Each c As Control In ViewHost.Controls.Cast(Of Control).ToArray
                c.Dispose()
            Next
            Dim View As New FlowLayoutPanel With {.Name = ViewName, .Dock = DockStyle.Fill, .AutoScroll = True}
            View.Controls.Add(New Label With {.Text = ViewName, .AutoSize = True})
            ViewHost.Controls.Add(View)
            Build(View)
            CurrentViewName = ViewName
            RaiseEvent CurrentViewChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Adds the parts and controls that Views.txt gives for this place (place|part|kind|name|text).</summary>
        Private Sub Build(ByVal Place As Control)
            For Each f() As String In ViewLines
                If f(0) <> Place.Name Then Continue For
                Dim Part As Control = Place
                If f(1) <> "" Then
                    Dim Found() As Control = Place.Controls.Find(f(1), False)
                    If Found.Length > 0 Then
                        Part = Found(0)
                    Else
                        If f(2) = "bar" Then
                            Dim OnTop As Boolean = TypeOf Place Is DockSite
                            Part = New Bar With {.Dock = If(OnTop, DockStyle.Top, DockStyle.Fill), .LayoutStyle = If(OnTop, ToolStripLayoutStyle.HorizontalStackWithOverflow, ToolStripLayoutStyle.VerticalStackWithOverflow)}
                        Else
                            Part = New FlowLayoutPanel With {.AutoSize = True, .BorderStyle = BorderStyle.FixedSingle}
                            Part.Controls.Add(New Label With {.Text = f(1), .AutoSize = True})
                        End If
                        Part.Name = f(1)
                        Place.Controls.Add(Part)
                    End If
                End If
                Select Case f(2)
                    Case "menu"
                        If Part.ContextMenuStrip Is Nothing Then Part.ContextMenuStrip = New ContextMenuStrip
                        Part.ContextMenuStrip.Items.Add(f(4))
                    Case "item", "hiddenitem"
                        CType(Part, Bar).Items.Add(New BaseItem(f(3), f(4)) With {.Visible = f(2) = "item"})
                    Case "view"
                        Dim Item As New BaseItem(f(3), f(4))
                        AddHandler Item.Click, Sub(s, e) ShowView(CType(s, BaseItem).Name)
                        CType(Part, Bar).Items.Add(Item)
                    Case "option"
                        Dim Options As ButtonX = Part.Controls.Find("OptionsButton", False).FirstOrDefault
                        If Options Is Nothing Then
                            Options = New ButtonX With {.Name = "OptionsButton", .Text = "Options", .AutoSize = True}
                            Part.Controls.Add(Options)
                        End If
                        Options.SubItems.Add(New BaseItem(f(3), f(4)))
                    Case "button"
                        AddControl(Part, New Button With {.AutoSize = True}, f)
                    Case "textbox"
                        AddControl(Part, New TextBox, f)
                    Case "checkbox"
                        AddControl(Part, New CheckBox With {.AutoSize = True}, f)
                    Case "combo"
                        AddControl(Part, New ComboBox With {.AutoSize = True}, f)
                    Case "field"
                        Part.Controls.Add(New Label With {.Text = f(4), .AutoSize = True})
                        Part.Controls.Add(New TextBox With {.Name = f(3)})
                        Part.Controls.Add(New Button With {.Text = "...", .Width = 24})
                End Select
            Next
        End Sub

        Private Shared Sub AddControl(ByVal Part As Control, ByVal c As Control, ByVal f() As String)
            c.Name = f(3)
            c.Text = f(4)
            If Not TypeOf Part Is FlowLayoutPanel Then c.Dock = DockStyle.Bottom
            Part.Controls.Add(c)
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            RaiseEvent BeforeLogoff(Me, EventArgs.Empty)
            For Each p As IPlugin In Plugins
                p.OnUnload()
            Next
        End Sub
    End Class

    Module Program
        ''' <summary>ActHost.exe [users database file] [log-on name]</summary>
        <STAThread()>
        Sub Main(ByVal args() As String)
            Application.EnableVisualStyles()
            Dim App As New ActApplication
            App.OpenDatabase(If(args.Length > 0, args(0), Path.Combine(Application.StartupPath, "Users.txt")))
            App.LoadPlugins()
            App.Show()
            App.LogOn(If(args.Length > 1, args(1), ""))
            Application.Run(App)
        End Sub
    End Module

End Namespace
