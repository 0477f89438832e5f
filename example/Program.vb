' The start: loads the VectorComponents library as the host does, lists it, or places one component,
' feeds its inputs from text, solves it and prints its outputs and runtime messages.
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports GH_IO.Serialization
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Data
Imports Grasshopper.Kernel.Types

Public Module Program
  ''' <summary>
  ''' Run writes everything to a StringWriter, and only then is the buffer written to the console,
  ''' so the output comes out in one piece. Run returns 0 on success and 2 on any argument or lookup
  ''' error, and that value becomes the process exit code.
  ''' </summary>
  Public Function Main(args As String()) As Integer
    Dim output As New StringWriter()
    Dim code As Integer = Runner.Run(args, output)
    Console.Write(output.ToString())
    Return code
  End Function
End Module

Public Module Runner
  Private Const Usage As String = "Usage: Example [""<component name, nickname or class>"" [Input=value ...] [--init CODE] [--menu ""Item""] [--save FILE] [--open FILE] [--upgrade] [--preview] [--bake]]"

  ''' <summary>
  ''' Loads VectorComponents.dll from the folder the program runs from, not from the working
  ''' directory. LoadLibrary and LoadUpgraders each call this again.
  ''' </summary>
  Private Function LibraryAssembly() As Assembly
    Return Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VectorComponents.dll"))
  End Function

  ''' <summary>The library as the host finds it: its info and every object type it can place.</summary>
  Public Function LoadLibrary(ByRef info As GH_AssemblyInfo) As List(Of Type)
    Dim types As Type() = LibraryAssembly().GetExportedTypes()
    ' info is the first concrete GH_AssemblyInfo subclass, created through its parameterless
    ' constructor. It stays Nothing when the library exports none, and Run's listing reads it
    ' without a check.
    info = types.Where(Function(t) GetType(GH_AssemblyInfo).IsAssignableFrom(t) AndAlso Not t.IsAbstract).Select(Function(t) CType(Activator.CreateInstance(t), GH_AssemblyInfo)).FirstOrDefault()
    ' The kept types are concrete, have a public parameterless constructor and derive from
    ' GH_DocumentObject. That need not make them components, so the listing and FindType each
    ' filter for GH_Component where they need one.
    Return types.Where(Function(t) Not t.IsAbstract AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing AndAlso
                         GetType(GH_DocumentObject).IsAssignableFrom(t)).ToList()
  End Function

  ''' <summary>
  ''' With no arguments it lists the library. Otherwise args(0) names the component, and the steps
  ''' run in a fixed order: place, parse options (applying --init and --open at once), set inputs,
  ''' click menus, upgrade, solve, preview, bake, save. An input given on the command line therefore
  ''' replaces that input's data from an --open file.
  ''' </summary>
  Public Function Run(args As String(), out As TextWriter) As Integer
    Dim info As GH_AssemblyInfo = Nothing
    Dim types As List(Of Type) = LoadLibrary(info)
    If args.Length = 0 Then
      out.WriteLine("{0}: {1}", info.Name, info.Description)
      out.WriteLine("Licence {0}, version {1}, id {2}, by {3} ({4})", info.License, info.Version, info.Id, info.AuthorName, info.AuthorContact)
      For Each t As Type In types
        ' Each type is instantiated only to read its metadata. An object without an icon prints
        ' "none" for it.
        Dim obj As GH_DocumentObject = CType(Activator.CreateInstance(t), GH_DocumentObject)
        Dim icon As Bitmap = obj.Icon_24x24
        ' Hidden exposure is flagged as obsolete only on a GH_Component; a hidden non-component
        ' gets no flag.
        out.WriteLine("{0} ({1}) [{2}/{3}] {4}{5}, icon {6}", obj.Name, obj.NickName, obj.Category, obj.SubCategory, obj.Exposure,
                      If(obj.Exposure = GH_Exposure.hidden AndAlso TypeOf obj Is GH_Component, " (obsolete)", ""), If(icon Is Nothing, "none", icon.Width & "x" & icon.Height))
        Dim comp As GH_Component = TryCast(obj, GH_Component)
        ' Objects other than components have no parameter lists, so they get only the single line.
        If comp Is Nothing Then Continue For
        out.WriteLine("  in:  " & String.Join(", ", comp.Params.Input.Select(Function(p) Describe(p))))
        out.WriteLine("  out: " & String.Join(", ", comp.Params.Output.Select(Function(p) Describe(p))))
      Next
      ' Upgraders come from the same library and are listed after all objects.
      For Each u As IGH_UpgradeObject In LoadUpgraders()
        out.WriteLine("Upgrader {0}: {1} -> {2} ({3:yyyy-MM-dd})", u.GetType().Name, u.UpgradeFrom, u.UpgradeTo, u.Version)
      Next
      Return 0
    End If

    ' Every failure from here to the solve prints a message and returns 2.
    Dim type As Type = FindType(types, args(0))
    If type Is Nothing Then
      out.WriteLine("No component named '{0}'. {1}", args(0), Usage)
      Return 2
    End If
    Dim component As GH_Component = CType(Activator.CreateInstance(type), GH_Component)
    ' The component is placed in a fresh document, so that NewSolution later solves it and an
    ' upgrader can work on that document.
    Dim doc As New GH_Document()
    doc.AddObject(component, False)

    Dim inputs As New List(Of KeyValuePair(Of String, String))
    Dim menus As New List(Of String)
    Dim saveFile As String = Nothing
    Dim upgrade As Boolean = False, preview As Boolean = False, bake As Boolean = False
    ' i starts at 1 because args(0) is the component name. Options that take a value advance i
    ' once more inside the Select, so the shared step below skips that value.
    Dim i As Integer = 1
    While i < args.Length
      Dim a As String = args(i)
      Select Case a
        Case "--init"
          i += 1
          ' The init code is applied at once, before any command-line inputs and menu clicks.
          If Not TypeOf component Is IGH_InitCodeAware Then out.WriteLine("{0} takes no init code", component.Name) : Return 2
          CType(component, IGH_InitCodeAware).SetInitCode(args(i))
        Case "--menu" : i += 1 : menus.Add(args(i))
        Case "--save" : i += 1 : saveFile = args(i)
        Case "--upgrade" : upgrade = True
        Case "--preview" : preview = True
        Case "--bake" : bake = True
        Case "--open"
          i += 1
          Dim archive As New GH_Archive()
          If Not archive.ReadFromFile(args(i)) Then out.WriteLine("Cannot read '{0}'", args(i)) : Return 2
          ' The archive's root node goes straight to Read, mirroring the --save branch that writes
          ' the component to the root node. A file written by --save can therefore be reopened.
          component.Read(archive.GetRootNode())
        Case Else
          Dim eq As Integer = a.IndexOf("="c)
          ' An argument with no "=", or with "=" first (an empty name), is a usage error.
          ' Everything after the first "=" is the value, so "a=b=c" gives input a the value "b=c".
          If eq <= 0 Then out.WriteLine(Usage) : Return 2
          inputs.Add(New KeyValuePair(Of String, String)(a.Substring(0, eq), a.Substring(eq + 1)))
      End Select
      i += 1
    End While

    ' Repeated arguments for the same input are grouped, so X=1 X=2 gives X two values in branch
    ' {0}. Each group replaces that input's persistent data as a whole.
    For Each group As IGrouping(Of String, String) In inputs.GroupBy(Function(kv) kv.Key, Function(kv) kv.Value)
      Dim param As IGH_Param = FindParam(component.Params.Input, group.Key)
      If param Is Nothing Then out.WriteLine("No input named '{0}'", group.Key) : Return 2
      Try
        param.PersistentGoo.Clear()
        ' Values are split by their optional path prefix and grouped by path text. X={0;1}5
        ' X={0;1}6 X=7 puts 5 and 6 in branch {0;1} and 7 in branch {0}.
        For Each branch In group.Select(Function(v) SplitPath(v)).GroupBy(Function(pv) pv.Key.ToString())
          ' Within a branch, an empty value adds nothing, so X= alone passes an empty sequence for
          ' {0}. The text null adds a null item. Any other text is passed as a string for the
          ' parameter to convert.
          param.SetPersistentGoo(branch.Where(Function(pv) pv.Value <> "").Select(Function(pv) If(pv.Value = "null", Nothing, CObj(pv.Value))), branch.First().Key)
        Next
      Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is IndexOutOfRangeException OrElse TypeOf ex Is OverflowException
        out.WriteLine("Input {0}: cannot read '{1}' as {2}", group.Key, String.Join(" ", group), param.Type.Name)
        Return 2
      End Try
    Next

    ' Menus are clicked after the inputs are set, in command-line order. The first failure stops
    ' the run with its message.
    For Each m As String In menus
      Dim err As String = ClickMenu(component, m)
      If err IsNot Nothing Then out.WriteLine(err) : Return 2
    Next

    If upgrade Then
      ' The upgrader is chosen by matching UpgradeFrom to this component's ComponentGuid; the
      ' first match wins.
      Dim upgrader As IGH_UpgradeObject = LoadUpgraders().FirstOrDefault(Function(u) u.UpgradeFrom = component.ComponentGuid)
      If upgrader Is Nothing Then out.WriteLine("No upgrader for {0}", type.Name) : Return 2
      ' The inputs are described before Upgrade runs, so the old and new data can be compared in
      ' the output.
      Dim before As String = DescribeInputs(component)
      Dim replacement As GH_Component = TryCast(upgrader.Upgrade(component, doc), GH_Component)
      If replacement Is Nothing Then out.WriteLine("The upgrader ({0}) gave nothing", upgrader.GetType().Name) : Return 2
      out.WriteLine("Upgraded {0} ({1}) to {2} ({3}) with {4}", component.Name, type.Name, replacement.Name, replacement.GetType().Name, upgrader.GetType().Name)
      out.WriteLine("  inputs before: " & before)
      out.WriteLine("  inputs after:  " & DescribeInputs(replacement))
      out.WriteLine("  outputs: {0} -> {1}", String.Join(", ", component.Params.Output.Select(Function(p) p.NickName)), String.Join(", ", replacement.Params.Output.Select(Function(p) p.NickName)))
      ' Listing the document's objects shows whether the upgrade left the old component in place
      ' next to the replacement.
      out.WriteLine("  document holds: " & String.Join(", ", doc.Objects.Select(Function(o) o.Name)))
      ' From here on, the replacement is the one solved, previewed, baked and saved.
      component = replacement
    End If

    ' The redraw count is read before solving, so a redraw asked for by a background preview
    ' started during the solve is still noticed.
    Dim redraws As Integer = Rhino.RhinoDoc.ActiveDoc.Views.RedrawCount
    ' The solve runs through the document, not the component directly. Results are then read from
    ' the output parameters' volatile data.
    doc.NewSolution(False)
    PrintResults(component, out)
    If preview Then
      ' An invalid box, such as BoundingBox.Empty, prints "empty".
      out.WriteLine("Clipping box: " & If(component.ClippingBox.IsValid, GH_Convert.ToText(component.ClippingBox.Min) & " to " & GH_Convert.ToText(component.ClippingBox.Max), "empty"))
      PrintPreview(component, out, "Shaded preview", True)
      PrintPreview(component, out, "Wireframe preview", False)
      ' A preview built in the background asks for a redraw when it is done; wait a moment for one.
      Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
      ' Polls every 10 ms for up to one second. If no redraw arrives, the wait just ends and no
      ' extra preview is printed.
      While Rhino.RhinoDoc.ActiveDoc.Views.RedrawCount = redraws AndAlso watch.ElapsedMilliseconds < 1000
        Threading.Thread.Sleep(10)
      End While
      ' The second shaded pass shows what the preview draws once the background work is done.
      If Rhino.RhinoDoc.ActiveDoc.Views.RedrawCount <> redraws Then PrintPreview(component, out, "Shaded preview after redraw", True)
    End If
    If bake Then
      Dim ids As New List(Of Guid)
      ' BakeGeometry adds to ids the objects it puts into the active Rhino document, using default
      ' attributes.
      component.BakeGeometry(Rhino.RhinoDoc.ActiveDoc, New Rhino.DocObjects.ObjectAttributes(), ids)
      out.WriteLine("Baked {0} object(s):", ids.Count)
      For Each id As Guid In ids
        ' Geometry that is not a mesh is printed whole through GH_Convert.ToText.
        Dim geometry As Object = Rhino.RhinoDoc.ActiveDoc.Objects.FindGeometry(id)
        Dim mesh As Rhino.Geometry.Mesh = TryCast(geometry, Rhino.Geometry.Mesh)
        ' A baked mesh is summed up; its full text form (mesh:...) would run to thousands of numbers.
        out.WriteLine("  " & If(mesh Is Nothing, GH_Convert.ToText(geometry), String.Format("Mesh({0} vertices, {1} faces)", mesh.Vertices.Count, mesh.Faces.Count)))
      Next
    End If

    ' Saving comes last, so the file holds the component as it stands after inputs, menus and any
    ' upgrade.
    If saveFile IsNot Nothing Then
      Dim archive As New GH_Archive()
      component.Write(archive.GetRootNode())
      archive.WriteToFile(saveFile, True, False)
      out.WriteLine("Saved to " & saveFile)
    End If
    Return 0
  End Function

  ''' <summary>
  ''' Returns a new instance of each concrete IGH_UpgradeObject with a parameterless constructor,
  ''' created afresh on every call.
  ''' </summary>
  Private Function LoadUpgraders() As List(Of IGH_UpgradeObject)
    Return LibraryAssembly().GetExportedTypes().Where(Function(t) GetType(IGH_UpgradeObject).IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing).
      Select(Function(t) CType(Activator.CreateInstance(t), IGH_UpgradeObject)).ToList()
  End Function

  ''' <summary>Each input with its wires and persistent data: "X=1".</summary>
  Private Function DescribeInputs(component As GH_Component) As String
    Return String.Join(" ", component.Params.Input.Select(Function(p) p.NickName & "=" &
      If(p.SourceCount > 0, "<" & p.SourceCount & " wires>", If(p.PersistentGoo Is Nothing OrElse p.PersistentGoo.IsEmpty, "<none>", String.Join("|", p.PersistentGoo.AllData(False).Select(Function(g) If(g Is Nothing, "<null>", g.ToString())))))))
  End Function

  Private Function Describe(p As IGH_Param) As String
    ' Access prints as its enum name (item, list or tree), and "optional" is added only for
    ' optional inputs.
    Return String.Format("{0} ({1}, {2} {3}{4})", p.NickName, p.Name, p.Access, p.Type.Name, If(p.Optional, ", optional", ""))
  End Function

  Private Function FindType(types As List(Of Type), name As String) As Type
    ' The class-name match ignores case and is checked over every listed type, hidden ones
    ' included, before any instance is created.
    Dim byClass As Type = types.FirstOrDefault(Function(t) String.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase))
    If byClass IsNot Nothing Then Return byClass
    ' Only components take part in the name and nickname search.
    Dim objects As List(Of GH_DocumentObject) = types.Select(Function(t) CType(Activator.CreateInstance(t), GH_DocumentObject)).Where(Function(o) TypeOf o Is GH_Component).ToList()
    ' A name wins over a nickname, and a current component over its hidden (obsolete) namesake, which stays
    ' reachable by class name.
    Dim match As GH_DocumentObject = objects.Where(Function(o) String.Equals(o.Name, name, StringComparison.OrdinalIgnoreCase) OrElse o.NickName = name).
      OrderBy(Function(o) If(String.Equals(o.Name, name, StringComparison.OrdinalIgnoreCase), 0, 2) + If(o.Exposure = GH_Exposure.hidden, 1, 0)).FirstOrDefault()
    ' The ranks work out as: name on a current component 0, name on a hidden one 1, nickname only
    ' 2, or 3 if hidden. The nickname compare is case-sensitive while the name compare is not, and
    ' the result is Nothing when no component matches.
    Return match?.GetType()
  End Function

  Private Function FindParam(params As List(Of IGH_Param), key As String) As IGH_Param
    ' The nickname must match exactly, case included. Only when no input's nickname matches is the
    ' name tried without case.
    Return If(params.FirstOrDefault(Function(p) p.NickName = key),
              params.FirstOrDefault(Function(p) String.Equals(p.Name, key, StringComparison.OrdinalIgnoreCase)))
  End Function

  ''' <summary>"{0;1}value" puts the value in branch {0;1}; plain values go to {0}.</summary>
  Private Function SplitPath(value As String) As KeyValuePair(Of GH_Path, String)
    ' A value carries a path only if it starts with "{" and contains "}". "{0;1}5" gives path
    ' {0;1} and value "5". "{}5" fails in Integer.Parse on the empty index, and Run reports that
    ' as an unreadable input.
    If value.StartsWith("{") AndAlso value.Contains("}") Then
      Dim close As Integer = value.IndexOf("}"c)
      Dim indices As Integer() = value.Substring(1, close - 1).Split(";"c).Select(Function(s) Integer.Parse(s)).ToArray()
      Return New KeyValuePair(Of GH_Path, String)(New GH_Path(indices), value.Substring(close + 1))
    End If
    ' Plain values go to branch {0}, including ones like "5}" that contain a brace but do not
    ' start with one.
    Return New KeyValuePair(Of GH_Path, String)(New GH_Path(0), value)
  End Function

  ''' <summary>Opens the context menu as a right-click does and clicks the named item ("Parent/Item");
  ''' "Input:Item" opens the menu of that input instead of the component's; "Parent/Prefix=value" sets a
  ''' digit scroller.</summary>
  Private Function ClickMenu(component As GH_Component, spec As String) As String
    ' A drop-down that is never shown stands in for the right-click menu, and is filled below by
    ' the input or the component.
    Dim menu As New ToolStripDropDown()
    Dim colon As Integer = spec.IndexOf(":"c)
    ' A prefix before ":" is used only if it names an input. Otherwise the whole spec, colon
    ' included, is matched against the component's own menu.
    Dim param As IGH_Param = If(colon > 0, FindParam(component.Params.Input, spec.Substring(0, colon)), Nothing)
    If param IsNot Nothing Then
      param.AppendMenuItems(menu)
      spec = spec.Substring(colon + 1)
    Else
      component.AppendMenuItems(menu)
    End If
    Dim items As ToolStripItemCollection = menu.Items
    ' Parts are matched level by level against exact item text: in "Parent/Item", Parent is found
    ' at the top and Item among Parent's sub-items.
    Dim parts As String() = spec.Split("/"c)
    For k As Integer = 0 To parts.Length - 1
      Dim part As String = parts(k)
      Dim eq As Integer = part.IndexOf("="c)
      ' Only the last part can set a control. "Options/Radius=2.5" looks for a digit scroller with
      ' prefix Radius among the items under Options and sets it to 2.5, parsed with the invariant
      ' culture so "." is the decimal point.
      If k = parts.Length - 1 AndAlso eq > 0 Then
        Dim scroller As Grasshopper.GUI.GH_DigitScroller = items.OfType(Of ToolStripControlHost)().Select(Function(h) TryCast(h.Control, Grasshopper.GUI.GH_DigitScroller)).
          FirstOrDefault(Function(c) c IsNot Nothing AndAlso c.Prefix = part.Substring(0, eq))
        If scroller Is Nothing Then Return String.Format("No control '{0}'", part.Substring(0, eq))
        scroller.Value = Decimal.Parse(part.Substring(eq + 1), Globalization.CultureInfo.InvariantCulture)
        Exit For
      End If
      ' In any part other than the last, an "=" is simply part of the item text.
      Dim item As ToolStripMenuItem = items.OfType(Of ToolStripMenuItem)().FirstOrDefault(Function(x) x.Text = part)
      ' The error lists the texts at the current level, leaving out separators and other items
      ' with empty text.
      If item Is Nothing Then Return String.Format("No menu item '{0}' (items: {1})", part, String.Join(", ", items.OfType(Of ToolStripItem)().Select(Function(x) x.Text).Where(Function(x) x <> "")))
      If k = parts.Length - 1 Then
        ' Only the final item is clicked, and only when it is enabled; earlier parts just descend
        ' into their sub-items.
        If Not item.Enabled Then Return String.Format("Menu item '{0}' is disabled", part)
        item.PerformClick()
      Else
        items = item.DropDownItems
      End If
    Next
    ' Nothing means success; Run prints any returned text and stops.
    Return Nothing
  End Function

  ''' <summary>Draws the component as a viewport does, meshes then wires, and prints the draw calls.</summary>
  Private Sub PrintPreview(component As GH_Component, out As TextWriter, title As String, shaded As Boolean)
    ' Meshes are drawn before wires into one recording pipeline, so the calls print in that order.
    ' shaded chooses the mode the pipeline is built with.
    Dim display As New Rhino.Display.DisplayPipeline(shaded)
    Dim args As New GH_PreviewArgs(display, New Rhino.Display.RhinoViewport())
    component.DrawViewportMeshes(args)
    component.DrawViewportWires(args)
    out.WriteLine(title & ":")
    For Each c As String In display.Calls
      out.WriteLine("  " & c)
    Next
  End Sub

  Private Sub PrintResults(component As GH_Component, out As TextWriter)
    out.WriteLine("{0} ({1})", component.Name, component.NickName)
    ' Message is printed only when it is set.
    If Not String.IsNullOrEmpty(component.Message) Then out.WriteLine("Message: " & component.Message)
    For Each p As IGH_Param In component.Params.Output
      out.WriteLine("{0} ({1}):", p.NickName, p.Name)
      ' Items are printed per branch in the order of Paths, with their index, e.g. "{0}[1] 3" for
      ' the second item of branch {0}; null items print <null>.
      For Each path As GH_Path In p.VolatileData.Paths
        Dim items As IList = p.VolatileData.get_Branch(path)
        For k As Integer = 0 To items.Count - 1
          out.WriteLine("  {0}[{1}] {2}", path, k, If(items(k) Is Nothing, "<null>", items(k).ToString()))
        Next
      Next
    Next
    ' Runtime messages of every level follow the outputs, one per line as "Level: text".
    For Each m As KeyValuePair(Of GH_RuntimeMessageLevel, String) In component.AllRuntimeMessages
      out.WriteLine("{0}: {1}", m.Key, m.Value)
    Next
  End Sub
End Module
