' Runs a Windows Forms editor that loads a tree of descriptor objects from a 3DO XML document into
' a tree view, lists the selected node's properties in a list view, and previews that node in a
' Direct3D panel. Selecting a tree node stores it in curNode, and most later actions read
' curNode.Tag late-bound and call members such as CreateGeometry, GetRadius, render, LoadListView
' and newChild on it. The Direct3D device is disposed whenever the file, the panel size, the
' preview option or the window state changes, and InitializeGraphics rebuilds it while preview is
' on. After a rebuild the node's geometry must be made again with CreateGeometry before Render can
' draw it. Render draws an optional textured ground grid, which CreateGround and CreateGroundIndex
' build on first use, then the node, then an optional frame-rate line. Edits set bDirty, and the
' closing handler uses it to offer a save.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Public Class frmXMLToThreedo

    ''' <summary>
    ''' Set to Nothing whenever it is disposed, and Render and most handlers test for Nothing, so
    ''' any new disposal path should keep that pairing.
    ''' </summary>
    Private device As Device = Nothing      ' Our rendering device
    Dim mesh As Mesh = Nothing      ' Our mesh object
    ''' <summary>
    ''' Kept for the form's lifetime and refilled by each InitializeGraphics call, so every
    ''' recreated device takes the current panel size.
    ''' </summary>
    Dim presentParams As New PresentParameters()
    ''' <summary>
    ''' While True, Render returns without drawing. Handlers raise it around CreateGeometry calls,
    ''' and InitializeGraphics clears it at the end.
    ''' </summary>
    Dim pause As Boolean = False
    Dim bmp As Bitmap
    ''' <summary>
    ''' The open document's root object, Nothing until a file is created or opened. The context menu
    ''' popup, the options handler and the save paths check it.
    ''' </summary>
    Dim tdo As tdo
    ''' <summary>
    ''' Set by tree selection and by the context menu popup. Its Tag is the object that Render draws
    ''' and that the menu actions edit.
    ''' </summary>
    Dim curNode As TreeNode     'curNode holds the current node
    Dim bStats As Boolean = False   'hold if we want to show the fps
    Dim filename As String  'hold the filename selected
    Dim tdofilename As String 'hold the tdo filename for 3do compile
    ''' <summary>
    ''' Created by InitializeGraphics on the preview panel. SetupMatrices reads its rotation and
    ''' translation each frame and passes it the back buffer size and the radius.
    ''' </summary>
    Private arcBall As GraphicsArcBall
    Private objectCenter As Vector3
    ''' <summary>
    ''' Scales the camera distance, the clip range, the arc ball and light 0. It is set to 20 when
    ''' the device is created and replaced by the node's GetRadius after each geometry build.
    ''' </summary>
    Private objectRadius As Single = 0
    ' A font for drawing text
    Private drawingFont As GraphicsFont = Nothing

    Private frameStats As String
    ''' <summary>
    ''' Frames drawn since lastTime, which is the timer value at the last frame-rate update. Render
    ''' divides one by the elapsed time once more than a second has passed.
    ''' </summary>
    Private frames As Integer
    Private lastTime As Single

    Private framePerSecond As Single
    ''' <summary>
    ''' Integer scale applied to the world matrix. The keys and the mouse wheel keep it between 0
    ''' and 500, and each new tree selection resets it to 1.
    ''' </summary>
    Private zoom As Integer = 1
    ''' <summary>
    ''' Menu items are built once here and reattached to ContextMenu1 by ContextMenu1_Popup as the
    ''' selected node's type allows; frmXMLToThreedo_Load wires their Click handlers.
    ''' </summary>
    Private mnuNewStateSwitchDesc As New System.Windows.Forms.MenuItem("New StateSwitch Descriptor")
    Private mnuNewLodDesc As New System.Windows.Forms.MenuItem("New Lod Descriptor")
    Private mnuNewGroupDesc As New System.Windows.Forms.MenuItem("New Group Descriptor")
    Private mnuNewEmptyDesc As New System.Windows.Forms.MenuItem("New Empty Descriptor")
    Private mnuImportShapeDesc As New System.Windows.Forms.MenuItem("Import ShapeDescriptor")
    Private mnuNewLinkDesc As New System.Windows.Forms.MenuItem("New Link Descriptor")
    Private mnuCopy As New System.Windows.Forms.MenuItem("Copy")
    Private mnuDel As New System.Windows.Forms.MenuItem("Delete")
    Private mnuPaste As New System.Windows.Forms.MenuItem("Paste")
    Private mnuMoveUp As New System.Windows.Forms.MenuItem("Move Up")
    Private mnuMoveDn As New System.Windows.Forms.MenuItem("Move Down")
    Private mnuExportX As New System.Windows.Forms.MenuItem("Export to .x")
    Private mnuLinkRefresh As New System.Windows.Forms.MenuItem("Refresh Link")
    Private mnuAddStateValue As New System.Windows.Forms.MenuItem("Add State Value")
    Private mnuAddSwitchValue As New System.Windows.Forms.MenuItem("Add Switch Value")
    Private mnuLoadAllLinks As New System.Windows.Forms.MenuItem("Load All Child Links")
    Private mnuUnLoadAllLinks As New System.Windows.Forms.MenuItem("UnLoad All Child Links")
    Private mnuSetAllRefToZero As New System.Windows.Forms.MenuItem("Set All Subnode To Ref=0")
    ''' <summary>
    ''' Holds a reference to the tree node, not a copy, so paste sees the node as it is at paste
    ''' time.
    ''' </summary>
    Private copyNode As TreeNode 'hold node to copy from/to
    ''' <summary>
    ''' Panel size when the device was last created; Render compares it with the current size to
    ''' decide whether to rebuild the device.
    ''' </summary>
    Dim oldwidth As Integer
    Dim oldheight As Integer
    ''' <summary>
    ''' Read from saved settings at startup and again after the options dialog. When False,
    ''' InitializeGraphics and Render do nothing.
    ''' </summary>
    Dim bPreview As Boolean = utils.GetPreview() <> 0
    Public groundTexture As Texture = Nothing
    ''' <summary>
    ''' The vertex and index buffers are created together in Render and disposed or cleared together
    ''' everywhere else. Code that tests only the vertex buffer therefore assumes the index buffer
    ''' matches it.
    ''' </summary>
    Dim groundVertexBuffer As VertexBuffer = Nothing
    Dim groundIndexBuffer As IndexBuffer = Nothing
    Dim numGroundIndices As Integer = 0
    Dim numGroundVertices As Integer = 0
    Dim canDrawReflection As Boolean = False
    Dim canDoALphaBlend As Boolean = False
    ''' <summary>
    ''' World-space size of the ground grid. CreateGround centres the grid on the origin, so 20
    ''' spans −10 to +10 on X and on Y.
    ''' </summary>
    Public GroundWidth As Single = 20.0F
    Public GroundHeight As Single = 20.0F
    ''' <summary>
    ''' Cells per side. InitializeGraphics derives the vertex and index counts from it, so a change
    ''' only takes effect at the next call.
    ''' </summary>
    Public GroundGridSize As Integer = 8
    ''' <summary>
    ''' Number of times the ground texture repeats across the whole grid; CreateGround scales the
    ''' texture coordinates by it.
    ''' </summary>
    Public GroundTile As Integer = 32
    Public GroundColor As Integer = &HCCCCCCCC
    ''' <summary>
    ''' Typed Object, so the Not, And and If tests on it run through late binding on the boxed
    ''' Boolean.
    ''' </summary>
    Public bGroundPlane As Object = utils.GetGroundPlane() <> 0
    Dim bDirty As Boolean = False
    ''' <summary>
    ''' Corner positions of the ground grid, which CreateGround captures after filling the vertex
    ''' buffer.
    ''' </summary>
    Dim a, b, c, d As Vector3
    Dim caps As Caps
    ''' <summary>
    ''' True while the window is minimized, set by EnvironmentResized; Render returns at once while
    ''' it is set.
    ''' </summary>
    Public bMin As Boolean = False
    ''' <summary>
    ''' Remember the on/off state of lights 0 and 1 for the F2 and F3 keys.
    ''' </summary>
    Private bLight1 As Boolean = True
    Private bLight2 As Boolean = True

    ''' <summary>
    ''' Shared across the class rather than held per form instance. The Object-typed flags below are
    ''' flipped with Not by the key and menu handlers through late binding.
    ''' </summary>
    Public Shared isWireFrame As Boolean = False 'Use for wireframe
    Public Shared bTexture As Object = True
    Public Shared bSpecular As Object = True
    Public Shared bEnvironment As Object = True
    Public Shared bDamageRearend As Object = False
    Public Shared bDamageHood As Object = False
    Public Shared bDamageGrill As Object = False
    Public Shared bDamageCorners As Object = False
    Public Shared bDamageChassis As Object = False
    Public Shared DamageLevel24 As Object = False
    Public Shared DamageLevel16 As Object = False
    Public Shared DamageLevel8 As Object = False
    Public Shared DamageLevel0 As Object = False

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for common dialogs such as the file pickers
    ''' used here. Run blocks until the form closes.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New frmXMLToThreedo())
    End Sub

#Region "frm Initialise and Render"
    ''' <summary>
    ''' Creates the device for the preview panel and loads the ground texture, but only when preview
    ''' is on. Otherwise it falls through and returns False, the default for a Boolean function.
    ''' Callers either dispose the old device first or call it only when none exists. Most of them
    ''' then call CreateGeometry on the current node, which takes the new device.
    ''' </summary>
    Public Function InitializeGraphics() As Boolean
        If bPreview Then 'bail out of loading graphics if Preview is set to off
            ' A new arc ball and a new font are made on every call, replacing the previous ones.
            arcBall = New GraphicsArcBall(pb3d)
            drawingFont = New GraphicsFont("Arial", System.Drawing.FontStyle.Bold)
            lastTime = 0.0F
            frames = 0
            ' Each cell needs two triangles of three indices. With GroundGridSize 8 this gives 9 ×
            ' 9 = 81 vertices and 8 × 8 × 6 = 384 indices.
            numGroundVertices = (GroundGridSize + 1) * (GroundGridSize + 1)
            numGroundIndices = GroundGridSize * GroundGridSize * 6
            Try
                presentParams.Windowed = True
                presentParams.SwapEffect = SwapEffect.Discard
                'Use a depth buffer when creating the device
                presentParams.EnableAutoDepthStencil = True
                ' A 16-bit depth buffer. SetupMatrices puts the near and far planes at
                ' objectRadius/64 and 100 × objectRadius, a far-to-near ratio of 6400 whatever the
                ' radius.
                presentParams.AutoDepthStencilFormat = DepthFormat.D16
                ' The back buffer matches the panel's client area, and the size is kept in
                ' oldwidth and oldheight for the resize test in Render.
                presentParams.BackBufferWidth = (Me.pb3d.ClientRectangle.Right - Me.pb3d.ClientRectangle.Left)
                presentParams.BackBufferHeight = (Me.pb3d.ClientRectangle.Bottom - Me.pb3d.ClientRectangle.Top)
                oldwidth = presentParams.BackBufferWidth
                oldheight = presentParams.BackBufferHeight
                ' Format.Unknown lets a windowed device take the desktop's current display format.
                presentParams.BackBufferFormat = Microsoft.DirectX.Direct3D.Format.Unknown 'D3DFMT_UNKNOWN
                'Windowed mode needs this to be zero
                presentParams.FullScreenRefreshRateInHz = 0
                ' D3DPRESENT_INTERVAL_IMMEDIATE
                presentParams.PresentationInterval = PresentInterval.Immediate
                'The control that Direct3D renders to
                presentParams.DeviceWindow = Me.pb3d
                ' A starting radius until the selected node's GetRadius replaces it. SetupLights,
                ' reached through OnResetDevice below, positions light 0 from this value.
                objectRadius = 20.0F
                ' Ground buffers belong to the device they were built on, so the next Render
                ' builds them again on this one.
                groundVertexBuffer = Nothing
                groundIndexBuffer = Nothing
                ' Hardware rasterizing with software vertex processing. If creation throws a
                ' DirectXException, control goes to the Catch below and device stays Nothing,
                ' which Render treats as nothing to draw.
                device = New Device(0, DeviceType.Hardware, pb3d, CreateFlags.SoftwareVertexProcessing, presentParams)

                ' Hook the device reset event
                AddHandler device.DeviceReset, AddressOf OnResetDevice
                ' Creating the device does not raise DeviceReset, so the handler is called once
                ' directly to apply the first render states and lights.
                OnResetDevice(device, Nothing)

                ' A resize of the panel raises DeviceResizing. EnvironmentResized answers it by
                ' rebuilding the device, or by dropping it when the window is minimized.
                AddHandler device.DeviceResizing, AddressOf EnvironmentResized

                ' initialize the font
                drawingFont.InitializeDeviceObjects(device)
                ' load up a starting ground plane.

                Try
                    ' The ground texture is read from the application folder. If loading fails, a
                    ' message appears, groundTexture keeps its previous value and setup continues.
                    Dim strMediaPath As String = System.Windows.Forms.Application.StartupPath & "\Ground.bmp"
                    groundTexture = TextureLoader.FromFile(device, strMediaPath, -1, -1, -1, Usage.None, Microsoft.DirectX.Direct3D.Format.Unknown, Pool.Managed, Filter.Triangle Or Filter.Mirror, Filter.Triangle Or Filter.Mirror, 0)
                Catch
                    Dim notFoundException As New MediaNotFoundException
                    MsgBox("Error loading file")
                End Try
                ' Determine if we can do transparency with this card
                ' See if we have the needed caps
                caps = device.DeviceCaps
                ' Records whether the card supports both the source-alpha and the
                ' inverse-source-alpha blend factors; canDrawReflection follows this result.
                canDoALphaBlend = (caps.SourceBlendCaps.SupportsSourceAlpha And _
                  caps.DestinationBlendCaps.SupportsInverseSourceAlpha)
                If (canDoALphaBlend = True) Then canDrawReflection = True
                ' Clearing pause here ends any pause a caller left set.
                pause = False
            Catch ex As DirectXException
                Return False
            End Try
            ' Return success
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reapplies the device-wide states that a reset discards: depth testing, clockwise-face
    ''' culling and lighting, then the material and the lights. Each call also moves the current
    ''' directory to the parent of the application folder, so relative file paths resolve from
    ''' there.
    ''' </summary>
    Public Sub OnResetDevice(ByVal sender As Object, ByVal e As EventArgs)
        ' Get a reference to our Device
        Dim dev As Device
        Dim ExMaterial As ExtendedMaterial() = Nothing

        System.IO.Directory.SetCurrentDirectory(System.Windows.Forms.Application.StartupPath & "\..\")
        dev = CType(sender, Device)
        dev.RenderState.ZBufferEnable = True
        dev.RenderState.CullMode = Cull.Clockwise
        dev.RenderState.Lighting = True
        ' Set up the lights
        SetupLights()
    End Sub
    ''' <summary>
    ''' Rebuilds the world, view and projection matrices every frame from the arc ball, zoom and
    ''' objectRadius. The world matrix applies the rotation, then the arc-ball translation, then a
    ''' scaling by zoom with Z negated, which mirrors the depth axis. With objectRadius 20 the
    ''' camera sits at z = −60 looking at the origin with up along −Y. The near plane is then at
    ''' 0.3125 and the far plane at 2000.
    ''' </summary>
    Public Sub SetupMatrices()
        Dim AspectRatio As Single

        ' Set the World Matrix, then the ArcBall rotation and translation, then the zoom
        Dim matWorld As Matrix = Matrix.Translation(0.0F, 0.0F, 0.0F)
        ' zooming
        Dim matZoom As Matrix = Matrix.Scaling(zoom, zoom, -zoom)
        ' Rotate and position
        matWorld.Multiply(arcBall.RotationMatrix)
        matWorld.Multiply(arcBall.TranslationMatrix)
        matWorld.Multiply(matZoom)
        device.Transform.World = matWorld

        ' Set the View matrix
        device.Transform.View = Matrix.LookAtLH(New Vector3(0.0F, 0.0F, -3.0F * objectRadius), New Vector3(0.0F, 0.0F, 0.0F), New Vector3(0.0F, -1.0F, 0.0F))
        ' The arc ball is given the current back buffer size every frame, so it follows each
        ' device rebuild at a new size.
        arcBall.SetWindow(device.PresentationParameters.BackBufferWidth, device.PresentationParameters.BackBufferHeight, 0.85F)
        arcBall.Radius = objectRadius
        ' Set up our projection matrix
        AspectRatio = CSng(device.PresentationParameters.BackBufferWidth) / CSng(device.PresentationParameters.BackBufferHeight)
        device.Transform.Projection = Matrix.PerspectiveFovLH(CSng(Math.PI / 4), AspectRatio, (objectRadius / 64.0F), (objectRadius * 100.0F))
        ' Set render state to ensure proper rendering of scene
        device.RenderState.SpecularEnable = False
        ' We want color fidelity
        device.RenderState.DitherEnable = False
        ' Track wireframe status
        If isWireFrame = True Then
            device.RenderState.FillMode = FillMode.WireFrame
        Else
            device.RenderState.FillMode = FillMode.Solid
        End If

    End Sub

    ''' <summary>
    ''' Sets a white diffuse and ambient material, a dim warm ambient colour, a directional light 0
    ''' shining along +Z that is switched on, and a point light 1 above and in front of the origin.
    ''' Light 1 is configured and committed here, but its Enabled property is set only by the F3
    ''' key.
    ''' </summary>
    Private Sub SetupLights()
        ' Set up a material. The material here just has the diffuse and ambient
        ' colors set to white. Note that only one material can be used at a time.
        Dim vBlack As Color = Color.White
        Dim vColor As Color = Color.White

        Dim mtrl As New Microsoft.DirectX.Direct3D.Material
        mtrl.Diffuse = vColor
        mtrl.Ambient = vBlack
        device.Material = mtrl
        ' Set ambient light
        device.RenderState.Ambient = Color.FromArgb(80, 80, 64)
        ' Set up a white, directional light.
        ' Note that many lights may be active at a time (but each one slows down
        ' the rendering of our scene).
        device.Lights(0).Type = Microsoft.DirectX.Direct3D.LightType.Directional
        device.Lights(0).Diffuse = Color.FromArgb(200, 200, 200)
        device.Lights(0).Position = New Vector3(0, 0, objectRadius)
        ' Normalizing (0, 0, objectRadius) gives (0, 0, 1) for any positive radius, so only the
        ' direction matters; Direct3D ignores Position for directional lights.
        device.Lights(0).Direction = Vector3.Normalize(New Vector3(0, 0, objectRadius))
        device.Lights(0).Range = 100.0F
        device.Lights(0).Commit()
        device.Lights(0).Enabled = True
        ' Set up a point light
        device.Lights(1).Type = Microsoft.DirectX.Direct3D.LightType.Point
        device.Lights(1).Diffuse = Color.FromArgb(200, 200, 200)
        device.Lights(1).Position = New Vector3(0.3F, 4.5F, -5.0F)
        ' A linear attenuation of 0.4 dims the point light with distance, out to its 100-unit
        ' range.
        device.Lights(1).Attenuation1 = 0.4F
        device.Lights(1).Range = 100.0F
        device.Lights(1).Commit()

    End Sub
    ''' <summary>
    ''' Draws one frame into the preview panel. It returns early while minimized, with preview off,
    ''' with no device or while paused, and it rebuilds the device if the panel has been resized. It
    ''' then clears the target, sets the matrices, builds the ground grid if needed and draws it,
    ''' then draws the selected node and, optionally, the frame rate. Exceptions from the node's
    ''' render are swallowed, so a node that fails draws nothing and the frame still completes.
    ''' </summary>
    Private Sub Render()
        ' Declare reflection matrix
        Dim matReflect As New Matrix
        Dim oldWorld As Matrix
        Dim orig As Vector3
        Dim plane1 As Plane
        If bMin = True Then Return
        If bPreview = False Then Return
        If Not device Is Nothing Then
            If pause Then
                Return
            End If

            ' Keep track of the time lapse and frame count
            Dim time As Single = DXUtil.Timer(DirectXTimer.GetAbsoluteTime)

            ' The device is rebuilt only when more than a second has passed since lastTime and the
            ' panel size differs from the size recorded at creation. After the rebuild, the node's
            ' geometry and radius must be made again on the new device.
            If (time - lastTime > 1.0F) And ((oldwidth <> pb3d.Width) Or (oldheight <> pb3d.Height)) Then
                device.Dispose()
                device = Nothing
                InitializeGraphics()
                If Not curNode Is Nothing Then
                    Dim _object As Object = curNode.Tag
                    If Not _object Is Nothing Then
                        _object.CreateGeometry(device)
                        objectRadius = _object.GetRadius()
                        arcBall.Radius = objectRadius
                    End If
                End If
            End If

            device.BeginScene()
            ' Depth is cleared to 1.0, the far value, and the background colour comes from saved
            ' settings.
            device.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, utils.GetColor(), 1.0F, 0)
            SetupMatrices()
            ' Now try and draw the ground plane
            If (groundVertexBuffer Is Nothing) And bGroundPlane Then
                groundVertexBuffer = New VertexBuffer(GetType(ColorVertex), _
                  numGroundVertices, device, Usage.WriteOnly, _
                  ColorVertex.Format, Pool.Default)
                AddHandler groundVertexBuffer.Created, New EventHandler(AddressOf CreateGround)
                CreateGround(groundVertexBuffer, Nothing)
                ' Int16 indices allow at most 32,767 addressable vertices; the default 8 × 8 grid
                ' uses indices 0 to 80.
                groundIndexBuffer = New IndexBuffer(GetType(Int16), _
                    numGroundIndices, device, _
                    Usage.WriteOnly, Pool.Default)
                AddHandler groundIndexBuffer.Created, _
                    New EventHandler(AddressOf CreateGroundIndex)
                CreateGroundIndex(groundIndexBuffer, Nothing)
            End If
            canDrawReflection = False
            ' Reflection is done before the ground is drawn,
            ' otherwise we cause problems with Z buffering and reflection
            ' Save the world matrix here before we apply the mirror
            If (canDrawReflection And bGroundPlane) Then
                oldWorld = device.Transform.World
                orig = New Vector3(0, -1, -objectRadius * 3)
                Dim temp As Vector3
                temp = orig
                ' Reflect our scene on the current ground plane set up above
                plane1 = Plane.FromPoints(a, b, c)
                matReflect.Reflect(plane1)
                device.Transform.World = matReflect ' set the new world transform
                ' Next set up the user clipping planes
                device.ClipPlanes(0).Plane = Plane.FromPoints(b, a, temp)
                device.ClipPlanes(1).Plane = Plane.FromPoints(d, b, temp)
                device.ClipPlanes(2).Plane = Plane.FromPoints(c, d, temp)
                device.ClipPlanes(3).Plane = Plane.FromPoints(a, c, temp)
                device.ClipPlanes.EnableAll()
                ' Draw the object for the reflection. Matrices are set
                ' so it will be drawn as the reflection
                If Not curNode Is Nothing Then
                    Dim _object As Object = curNode.Tag
                    If Not _object Is Nothing Then
                        Try
                            _object.render(device)
                        Catch ex As Exception
                        End Try
                    End If
                End If
                ' Reset the world matrix
                device.Transform.World = oldWorld
                ' Disable the clip planes
                device.ClipPlanes.DisableAll()
                ' Reset any matrices
                SetupMatrices()
            End If

            ' Texture stage setup for the ground
            device.TextureState(0).AlphaOperation = TextureOperation.Disable
            ' The ground colour is the vertex diffuse colour multiplied by the ground texture.
            device.TextureState(0).ColorOperation = TextureOperation.Modulate
            device.TextureState(0).ColorArgument1 = TextureArgument.Diffuse
            device.TextureState(0).ColorArgument2 = TextureArgument.TextureColor

            ' Turn alpha blending on if we can
            If canDrawReflection And bGroundPlane Then
                device.RenderState.AlphaBlendEnable = True
                device.RenderState.SourceBlend = Blend.SourceAlpha
                device.RenderState.DestinationBlend = Blend.InvSourceAlpha
            End If

            ' One indexed triangle list covers the whole grid: for the default size, 384 indices
            ' make 128 triangles. The division yields a Double, which is narrowed to the Integer
            ' parameter.
            If bGroundPlane Then
                ' Set up texture for the ground and draw
                device.SetTexture(0, groundTexture)
                device.VertexFormat = ColorVertex.Format
                device.SetStreamSource(0, groundVertexBuffer, 0)
                device.Indices = groundIndexBuffer 'Set the index buffer
                device.DrawIndexedPrimitives(PrimitiveType.TriangleList, 0, 0, numGroundVertices, 0, numGroundIndices / 3)
            End If

            ' Reset the render states for the general scene
            device.RenderState.ZBufferEnable = True
            device.RenderState.ZBufferWriteEnable = True
            device.RenderState.AlphaBlendEnable = True
            device.TextureState(0).ColorOperation = TextureOperation.Disable

            If Not curNode Is Nothing Then
                Dim _object As Object = curNode.Tag
                If Not _object Is Nothing Then
                    Try
                        _object.render(device)
                    Catch ex As Exception
                    End Try
                End If
            End If

            ' The rendering of the 3D scene is complete at this point. All the code after this is status
            ' and optional display code
            frames += 1
            If (time - lastTime > 1.0F) Then
                framePerSecond = frames / (time - lastTime)
                lastTime = time
                frames = 0
            End If

            ' If we want to show it then show it
            If (bStats = True) Then
                ' Shows the average from the last completed interval together with the back buffer
                ' size, in yellow at the top-left of the panel.
                frameStats = String.Format("{0} fps ({1}x{2})", framePerSecond.ToString(), device.PresentationParameters.BackBufferWidth, device.PresentationParameters.BackBufferHeight)
                drawingFont.DrawText(2, 1, Color.Yellow, frameStats)
            End If

            device.EndScene()
            device.Present()
        End If
    End Sub


    ''' <summary>
    ''' Unsaved edits bring up a Yes/No/Cancel box. Yes saves through FileSave_Click and closes, No
    ''' closes without saving, and Cancel keeps the form open and skips the clean-up below. The
    ''' device and the ground buffers are then disposed; the index buffer goes with the vertex
    ''' buffer because the two are always created and cleared together.
    ''' </summary>
    Private Sub Me_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If bDirty Then
            Dim response As MsgBoxResult = MsgBox("Save?", MsgBoxStyle.YesNoCancel, "Dirty")
            If response = MsgBoxResult.Yes Then
                FileSave_Click(Nothing, Nothing)
            End If
            If response = MsgBoxResult.Cancel Then
                e.Cancel = True
                Return
            End If
        End If
        If Not device Is Nothing Then
            device.Dispose()
        End If
        device = Nothing
        If Not groundVertexBuffer Is Nothing Then
            groundVertexBuffer.Dispose()
            groundVertexBuffer = Nothing
            groundIndexBuffer.Dispose()
            groundIndexBuffer = Nothing
        End If
    End Sub
#End Region
#Region "frm toolbar"
    ''' <summary>
    ''' Buttons are matched by their position, so reordering ToolBar1's buttons changes which action
    ''' runs. Save from the toolbar does nothing when no document is open, whereas the File menu
    ''' shows a message.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Select Case ToolBar1.Buttons.IndexOf(e.Button)
            Case 0  'new from toolbar
                newTdo()
            Case 1  'open from toolbar
                Opentdo()
            Case 2  'Save from toolbar
                If Not Me.tdo Is Nothing Then
                    Me.Cursor = Cursors.WaitCursor
                    Me.tdo.Save()
                    Me.Cursor = Cursors.Default
                    bDirty = False
                End If
            Case 3  'Refresh from toolbar
                ViewRefresh_Click(Me, Nothing)
            Case 4 'Compile
                compile()
        End Select
    End Sub
    ''' <summary>
    ''' Asks for a file name, creates a new document at that path, reloads the tree and the device,
    ''' then expands and selects the root. Selecting the root after InitializeGraphics raises
    ''' tv1_AfterSelect while a device exists, so the root's geometry is built and drawn. Cancelling
    ''' the dialog changes nothing.
    ''' </summary>
    Public Sub newTdo()
        Dim saveFileDialog As New SaveFileDialog()
        saveFileDialog.InitialDirectory = utils.GetFilePath()
        saveFileDialog.Filter = "3DO XML files (*.xml|*.xml|All files (*.*)|*.*"
        saveFileDialog.FilterIndex = 1
        saveFileDialog.RestoreDirectory = True
        If (saveFileDialog.ShowDialog = DialogResult.OK) Then ' New Filename was selected 
            'clear the ui and create a new tdo
            tv1.Nodes.Clear()
            Me.tdo = Nothing
            Me.tdo = New tdo()
            Me.tdo.new3do(saveFileDialog.FileName)
            Me.Text = "MX: " & saveFileDialog.FileName
            filename = saveFileDialog.FileName
            Dim filePath As String = System.IO.Path.GetDirectoryName(saveFileDialog.FileName)
            ' Saves the chosen folder as the starting folder for later file dialogs.
            utils.SaveFilePath(filePath)
            'load the treeview with the new xml file
            Me.tdo.LoadTreeView(tv1)
            ' The old device is disposed so that InitializeGraphics can build a fresh one for the
            ' new document.
            If Not device Is Nothing Then
                device.Dispose()
                device = Nothing
            End If
            saveFileDialog.Dispose()        'Dispose control
            InitializeGraphics()
            tv1.Nodes.Item(0).ExpandAll()
            tv1.SelectedNode = tv1.Nodes.Item(0)
            bDirty = False
        End If
    End Sub


    ''' <summary>
    ''' Follows the same sequence as newTdo but loads an existing file, shows a wait cursor while
    ''' loading and leaves the tree collapsed. The ground buffers are cleared here as well, so
    ''' Render builds them again on the new device.
    ''' </summary>
    Public Sub Opentdo()
        Dim openFileDialog As New OpenFileDialog()
        openFileDialog.InitialDirectory = utils.GetFilePath()
        openFileDialog.Filter = "3DO XML files (*.xml|*.xml|All files (*.*)|*.*"
        openFileDialog.FilterIndex = 1
        openFileDialog.RestoreDirectory = True
        If (openFileDialog.ShowDialog() = DialogResult.OK) Then
            Me.Cursor = Cursors.WaitCursor
            tv1.Nodes.Clear()
            Me.tdo = Nothing
            Me.tdo = New tdo()
            Me.tdo.open3doXmlFile(openFileDialog.FileName)
            Me.Text = "MX: " & openFileDialog.FileName
            Dim filePath As String = System.IO.Path.GetDirectoryName(openFileDialog.FileName)
            utils.SaveFilePath(filePath)
            filename = openFileDialog.FileName
            'load the treeview with the opened xml file
            Me.tdo.LoadTreeView(tv1)
            If Not device Is Nothing Then
                device.Dispose()
                device = Nothing
            End If
            groundVertexBuffer = Nothing
            groundIndexBuffer = Nothing
            openFileDialog.Dispose()
            InitializeGraphics()
            ' Selecting the root raises tv1_AfterSelect, which loads the root's properties and
            ' draws it on the new device.
            tv1.SelectedNode = tv1.Nodes.Item(0)
            Me.Cursor = Cursors.Default
            bDirty = False
        End If
    End Sub
#End Region
#Region "frm Threed0 toolbar selected object listings panel"
    ''' <summary>
    ''' Makes the newly selected node current and refills the property list from its object. When a
    ''' device exists, it also rebuilds the object's geometry and radius before drawing. Zoom
    ''' returns to 1 on every selection, and a node without a Tag gets an empty list and draws
    ''' nothing.
    ''' </summary>
    Private Sub tv1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv1.AfterSelect
        Dim selected As System.Windows.Forms.TreeNode = e.Node
        Dim text As String = selected.Text
        Dim _object As Object
        curNode = e.Node
        _object = selected.Tag

        ' BeginUpdate and EndUpdate bracket the fill, so the list repaints only once.
        lv1.Items.Clear()
        lv1.BeginUpdate()
        If Not _object Is Nothing Then
            _object.LoadListView(lv1)
        End If
        lv1.EndUpdate()
        zoom = 1

        If Not _object Is Nothing And Not device Is Nothing Then
            ' Render returns early while pause is set, so nothing draws a half-built geometry.
            pause = True
            _object.CreateGeometry(device)
            objectRadius = _object.GetRadius()
            pause = False
        End If
        Render()
    End Sub
    ''' <summary>
    ''' Shows the hint that the node's object returns for the focused property's name. With no
    ''' focused item or no object, the status bar is cleared.
    ''' </summary>
    Private Sub lv1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv1.SelectedIndexChanged
        'When a property is selected in the list view, its help text is displayed in the 
        'statusbar.
        Dim _object As Object = curNode.Tag
        Dim listItem As ListViewItem = lv1.FocusedItem
        If Not _object Is Nothing AndAlso Not listItem Is Nothing Then
            SbHint.Text = _object.SetHint(listItem.Text)        'Get the SetHint for the item
        Else
            SbHint.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Edits the first selected property. For most objects a text dialog returns the new value. For
    ''' link objects the value is picked as a file and stored as its base name, after which the link
    ''' is refreshed and its geometry rebuilt. In both cases the list cell, the object and its saved
    ''' XML are updated, and the preview redraws.
    ''' </summary>
    Private Sub lv1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv1.DoubleClick
        Dim selectedItem As New System.Windows.Forms.ListView.SelectedListViewItemCollection(lv1)
        Dim dlgEditValue As New frmEditValue()
        Dim result As String
        Dim _object As Object = curNode.Tag

        'dlgEditValue dialog box for all selected objects except links
        If Not TypeOf (_object) Is LinkDesc Then
            dlgEditValue.setProperties(selectedItem.Item(0).Text, selectedItem.Item(0).SubItems.Item(1).Text)
            dlgEditValue.ShowDialog()
            result = dlgEditValue.getProperites()
            ' An empty string from the dialog counts as a cancel, so a property cannot be set to
            ' empty this way.
            If (result <> "") Then
                bDirty = True
                selectedItem.Item(0).SubItems.Item(1).Text = result
                _object.UpdateProp(selectedItem.Item(0).Text, result)
                _object.Save()
                Render()
            End If
        Else
            'special filename dialog box for link objects 
            Dim openFileDialog As New OpenFileDialog()
            openFileDialog.InitialDirectory = utils.GetLinkDir()
            openFileDialog.Filter = "Xml files (*.xml)|*.xml|All files (*.*)|*.*"
            openFileDialog.FilterIndex = 1
            openFileDialog.RestoreDirectory = True
            If (openFileDialog.ShowDialog() = DialogResult.OK) Then
                result = openFileDialog.FileName
                Dim f As New System.IO.FileInfo(result)
                ' Only the base name is kept: for wheel.xml, Name has 9 characters and Extension
                ' has 4, so Substring(0, 5) gives wheel.
                result = f.Name.Substring(0, f.Name.Length - f.Extension.Length)
                bDirty = True
                selectedItem.Item(0).SubItems.Item(1).Text = result
                _object.UpdateProp(selectedItem.Item(0).Text, result)
                _object.Save()
                ' LinkRefresh runs with True before the geometry is rebuilt, the same call that
                ' the Load All Child Links item makes.
                _object.LinkRefresh(True)
                If Not _object Is Nothing And Not device Is Nothing Then
                    _object.CreateGeometry(device)
                    objectRadius = _object.GetRadius()
                End If
                Render()

            End If
        End If
    End Sub
#End Region

#Region "frm 3D SCREEN from Threed0"
    Private Sub pb3d_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pb3d.Paint

    End Sub
#End Region
#Region "frm tool(bar) button "
    ''' <summary>
    ''' After the options dialog closes, the saved preview and ground-plane settings are read back.
    ''' Turning preview off disposes the device and repaints the panel. Turning it on with a
    ''' document open and no device rebuilds the device and redraws the current node.
    ''' </summary>
    Private Sub ToolsOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolsOptions.Click
        'open the frmOptions dialog, then apply the preview and ground plane settings
        Dim options As New frmOptions
        options.ShowDialog(Me)
        'may have selected to turn ON/OFF the preview img
        bPreview = utils.GetPreview() <> 0
        bGroundPlane = utils.GetGroundPlane() <> 0

        If Not bPreview Then
            If Not device Is Nothing Then
                device.Dispose()
                device = Nothing
                pb3d.Invalidate()
            End If
        Else
            ' this handles the scenario where you turn a ShowPreview OFF and then ON 
            ' without opening a new file
            groundVertexBuffer = Nothing
            groundIndexBuffer = Nothing
            If Not tdo Is Nothing And device Is Nothing Then
                InitializeGraphics()
                If (Not curNode.Tag Is Nothing) Then
                    curNode.Tag.CreateGeometry(device)
                    objectRadius = curNode.Tag.GetRadius()
                    Render()
                End If
            End If
        End If
    End Sub
#End Region
#Region "frm KEY DOWN via pressing key"
    ''' <summary>
    ''' Each key changes one piece of view state and redraws. W and S choose wireframe or solid, Z
    ''' and A zoom in and out, F shows or hides the frame rate and G the ground. B minimizes, F1 to
    ''' F3 switch lighting and the two lights, and 1 to 3 flip the shared texture, specular and
    ''' environment flags. F1 to F3 do nothing without a device; the other keys update their flags
    ''' anyway, and Render then returns early.
    ''' </summary>
    Private Sub frmXMLToThreedo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.W Then
            'wireframe on
            If Not device Is Nothing Then
                device.RenderState.FillMode = FillMode.WireFrame
            End If
            isWireFrame = True
            Render()
        End If
        If e.KeyCode = Keys.S Then
            'solid body 
            If Not device Is Nothing Then
                device.RenderState.FillMode = FillMode.Solid
            End If
            isWireFrame = False
            Render()
        End If
        If e.KeyCode = Keys.Z Then
            'zoom into the object
            zoom += 1
            If zoom > 500 Then
                zoom = 500
            End If
            Render()
        End If
        If e.KeyCode = Keys.A Then
            'zoom out of the object
            If zoom < 1 Then
                zoom = zoom - 0.1
            Else
                zoom -= 1
            End If
            If zoom < 0 Then
                zoom = 0
            End If
            Render()
        End If
        ' Handle keyboard input 
        If e.KeyCode = Keys.F Then
            ' Parsed as bStats = (bStats = False), which toggles the flag.
            bStats = bStats = False
            Render()
        End If
        If e.KeyCode = Keys.G Then
            ' bGroundPlane is Object-typed, so this Not works on the boxed Boolean through late
            ' binding.
            bGroundPlane = Not bGroundPlane
            Render()
        End If
        If e.KeyCode = Keys.B Then
            WindowState = FormWindowState.Minimized
        End If
        If e.KeyCode = Keys.F1 Then
            ' Lighting on / off
            If Not (device Is Nothing) Then
                ' The lighting state lives only on the device, so a rebuilt device has lighting on
                ' again because OnResetDevice sets it.
                device.RenderState.Lighting = Not device.RenderState.Lighting
                Render()
            End If
        End If
        If e.KeyCode = Keys.F2 Then
            If Not (device Is Nothing) Then
                bLight1 = Not bLight1
                device.Lights(0).Enabled = bLight1
                Render()
            End If
        End If
        If e.KeyCode = Keys.F3 Then
            If Not (device Is Nothing) Then
                bLight2 = Not bLight2
                device.Lights(1).Enabled = bLight2
                Render()
            End If
        End If
        ' Handle keyboard input 
        If e.KeyCode = Keys.D1 Then
            ' Texture on / off
            bTexture = Not bTexture
            Render()
        End If
        If e.KeyCode = Keys.D2 Then
            ' Specular on / off
            bSpecular = Not bSpecular
            Render()
        End If
        If e.KeyCode = Keys.D3 Then
            ' Env on / off
            bEnvironment = Not bEnvironment
            Render()
        End If
    End Sub
    Private Sub pb3d_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pb3d.MouseEnter
        ' When the mouse enters the 3d control give it the focus
        pb3d.Focus()
    End Sub
#End Region
#Region "frm context menu"
    ''' <summary>
    ''' Wires each context-menu item's Click handler once. ContextMenu1_Popup only adds and removes
    ''' the items, so no handler is attached twice.
    ''' </summary>
    Private Sub frmXMLToThreedo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' initialize  menu
        AddHandler mnuNewStateSwitchDesc.Click, New EventHandler(AddressOf mnuNewStateSwitchDesc_Click)
        AddHandler mnuNewLodDesc.Click, New EventHandler(AddressOf mnuNewLodSwitchDesc_Click)
        AddHandler mnuNewGroupDesc.Click, New EventHandler(AddressOf mnuNewGroup_Click)
        AddHandler mnuNewEmptyDesc.Click, New EventHandler(AddressOf mnuNewEmpty_Click)
        AddHandler mnuImportShapeDesc.Click, New EventHandler(AddressOf mnuImportShapeDesc_Click)
        AddHandler mnuCopy.Click, New EventHandler(AddressOf mnuCopy_Click)
        AddHandler mnuDel.Click, New EventHandler(AddressOf mnuDel_Click)
        AddHandler mnuPaste.Click, New EventHandler(AddressOf mnuPaste_Click)
        AddHandler mnuMoveUp.Click, New EventHandler(AddressOf mnuMoveUp_Click)
        AddHandler mnuMoveDn.Click, New EventHandler(AddressOf mnuMoveDn_Click)
        AddHandler mnuExportX.Click, New EventHandler(AddressOf mnuExportX_Click)
        AddHandler mnuLinkRefresh.Click, New EventHandler(AddressOf mnuLinkRefresh_Click)
        AddHandler mnuNewLinkDesc.Click, New EventHandler(AddressOf mnuNewLinkDesc_Click)
        AddHandler mnuAddStateValue.Click, New EventHandler(AddressOf mnuAddStateValue_Click)
        AddHandler mnuAddSwitchValue.Click, New EventHandler(AddressOf mnuAddSwitchValue_Click)
        AddHandler mnuLoadAllLinks.Click, New EventHandler(AddressOf mnuLoadAllLinks_Click)
        AddHandler mnuUnLoadAllLinks.Click, New EventHandler(AddressOf mnuUnLoadAllLinks_Click)
        AddHandler mnuSetAllRefToZero.Click, New EventHandler(AddressOf mnuSetAllRefToZero_Click)
    End Sub

    ''' <summary>
    ''' Creates a StateSwitchDesc in the current object's XML document, adds it as a child of that
    ''' object and refreshes the property list. Any exception, including having no current node,
    ''' shows a generic message.
    ''' </summary>
    Private Sub mnuNewStateSwitchDesc_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _object As Object
        Try
            If Not curNode.Tag Is Nothing Then
                _object = curNode.Tag
                Dim node As System.Xml.XmlNode = _object.GetXmlNode()
                ' The descriptor is built on the owner document, so it belongs to the same
                ' XmlDocument as the node it is added under.
                Dim desc As New StateSwitchDesc(node.OwnerDocument)        'new XML node given 3do root
                If Not desc Is Nothing Then
                    bDirty = True
                    _object.newChild(desc)
                    lv1.Items.Clear()
                    lv1.BeginUpdate()
                    If Not _object Is Nothing Then
                        _object.LoadListView(lv1)
                    End If
                    lv1.EndUpdate()
                End If
            End If
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a new LOD switch descriptor under the current object in the same steps as
    ''' mnuNewStateSwitchDesc_Click.
    ''' </summary>
    Private Sub mnuNewLodSwitchDesc_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'New lodSwitch
        Dim _object As Object
        Dim desc As LodSwitchDesc
        Dim node As System.Xml.XmlNode
        Try
            If Not curNode.Tag Is Nothing Then
                _object = curNode.Tag
                node = _object.GetXmlNode()
                desc = New LodSwitchDesc(node.OwnerDocument)        'new XML node given 3do root
                If Not desc Is Nothing Then
                    bDirty = True
                    _object.newChild(desc)
                    lv1.Items.Clear()
                    lv1.BeginUpdate()
                    If Not _object Is Nothing Then
                        _object.LoadListView(lv1)
                    End If
                    lv1.EndUpdate()
                End If
            End If
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a new group descriptor under the current object in the same steps as the other
    ''' new-descriptor items.
    ''' </summary>
    Private Sub mnuNewGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'New group
        Dim _object As Object
        Dim desc As GroupDesc
        Dim node As System.Xml.XmlNode
        Try
            If Not curNode.Tag Is Nothing Then
                _object = curNode.Tag
                node = _object.GetXmlNode()
                desc = New GroupDesc(node.OwnerDocument)
                If Not desc Is Nothing Then
                    bDirty = True
                    _object.newChild(desc)
                    lv1.Items.Clear()
                    lv1.BeginUpdate()
                    If Not _object Is Nothing Then
                        _object.LoadListView(lv1)
                    End If
                    lv1.EndUpdate()
                End If
            End If
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a new empty descriptor under the current object in the same steps as the other
    ''' new-descriptor items.
    ''' </summary>
    Private Sub mnuNewEmpty_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _object As Object
        Dim desc As EmptyDesc
        Dim node As System.Xml.XmlNode
        Try
            If Not curNode.Tag Is Nothing Then
                _object = curNode.Tag
                node = _object.GetXmlNode()
                desc = New EmptyDesc(node.OwnerDocument)
                If Not desc Is Nothing Then
                    bDirty = True
                    _object.newChild(desc)
                    lv1.Items.Clear()
                    lv1.BeginUpdate()
                    If Not _object Is Nothing Then
                        _object.LoadListView(lv1)
                    End If
                    lv1.EndUpdate()
                End If
            End If
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    ''' <summary>
    ''' Marks the document dirty before the import and refreshes the property list afterwards;
    ''' importShape itself rebuilds the device and redraws.
    ''' </summary>
    Private Sub mnuImportShapeDesc_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _object As Object
        Try
            If Not curNode.Tag Is Nothing Then
                _object = curNode.Tag
                bDirty = True
                importShape(_object)
                lv1.Items.Clear()
                lv1.BeginUpdate()
                If Not _object Is Nothing Then
                    'Refresh the listview with the new added property detail
                    _object.LoadListView(lv1)
                End If
                lv1.EndUpdate()
            End If
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    Private Sub mnuCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'remember the node to paste later
        copyNode = curNode
    End Sub

    ''' <summary>
    ''' The target object decides through CanPaste whether the copied node fits, and Paste receives
    ''' both the source and the target tree nodes.
    ''' </summary>
    Private Sub mnuPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _object As Object
        Try
            If Not curNode.Tag Is Nothing Then
                _object = curNode.Tag
                If _object.CanPaste(copyNode) Then
                    bDirty = True
                    _object.Paste(copyNode, curNode)
                Else
                    MsgBox("Can't paste this type here.")
                End If
            End If
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    ''' <summary>
    ''' The document is marked dirty even when the root is chosen and kept.
    ''' </summary>
    Private Sub mnuDel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _object As Object
        If Not curNode.Tag Is Nothing Then
            _object = curNode.Tag
            bDirty = True
            ' The XML is removed first, then the tree node; the root refuses and stays.
            _object.del()
            If Not TypeOf _object Is tdo Then curNode.Remove()
        End If
    End Sub

    ''' <summary>
    ''' Moves the object within its XML through MoveUp, then repeats the move in the tree. Nodes
    ''' labelled States or Switches are treated as fixed, and a node may not pass them. Example:
    ''' with children [States, A, B], moving B removes it to leave [States, A], finds A at index 1
    ''' and inserts B there, giving [States, B, A]. Moving A is refused because States is above it.
    ''' </summary>
    Private Sub mnuMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not curNode.Tag Is Nothing Then
            Dim parent As System.Windows.Forms.TreeNode = curNode.Parent
            Dim above As System.Windows.Forms.TreeNode = curNode.PrevNode
            ' The first node in the collection has no previous sibling.
            If above Is Nothing OrElse above.Text = "States" OrElse above.Text = "Switches" Then
                MsgBox("Can't move up", MsgBoxStyle.OKOnly + MsgBoxStyle.Information)
                Exit Sub
            End If
            Dim _object As Object
            _object = curNode.Tag
            bDirty = True
            _object.MoveUp()
            ' The node itself moves, so its descriptor keeps adding under the node that is shown.
            Dim moved As TreeNode = curNode
            ' Remove the node from its current location.
            parent.Nodes.Remove(moved)
            ' Insert the node before the previous sibling.
            Dim index As Integer = parent.Nodes.IndexOf(above)
            parent.Nodes.Insert(index, moved)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of mnuMoveUp_Click. Example: with [A, B, Switches], moving A removes it to leave [B,
    ''' Switches], finds B at index 0 and inserts A at index 1, giving [B, A, Switches]. Moving B is
    ''' refused because Switches is below it.
    ''' </summary>
    Private Sub mnuMoveDn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not curNode.Tag Is Nothing Then
            Dim parent As System.Windows.Forms.TreeNode = curNode.Parent
            Dim below As System.Windows.Forms.TreeNode = curNode.NextNode
            ' The last node in the collection has no next sibling.
            If below Is Nothing OrElse below.Text = "States" OrElse below.Text = "Switches" Then
                MsgBox("Can't move down", MsgBoxStyle.OKOnly + MsgBoxStyle.Information)
                Exit Sub
            End If

            Dim _object As Object
            _object = curNode.Tag
            bDirty = True
            _object.MoveDn()
            Dim moved As TreeNode = curNode
            ' Remove the node from its current location.
            parent.Nodes.Remove(moved)
            ' Insert the node after the next sibling.
            Dim index As Integer = parent.Nodes.IndexOf(below)
            parent.Nodes.Insert(index + 1, moved)
        End If
    End Sub

    'Build the context menu for the selected TreeView item
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ' Rebuilds the menu from scratch each time it opens, only for the tree view and only while
        ' a document is open. Every object node gets copy, delete, both moves and the three link
        ' and ref items, and paste appears only if the object accepts the copied node. Container
        ' types also get the six new-child items, and shape, link, state-switch and LOD nodes each
        ' get one extra item. If the source control is not the tree, the menu stays empty.
        Dim _object As Object
        If tdo Is Nothing Then Return
        ContextMenu1.MenuItems.Clear() 'remove existing menu items
        If ContextMenu1.SourceControl Is tv1 Then
            Dim selectedNode As TreeNode = tv1.SelectedNode
            ' The menu items depend on the selected node.
            curNode = selectedNode
            _object = selectedNode.Tag
            If Not _object Is Nothing Then
                ContextMenu1.MenuItems.Add(mnuCopy)
                ContextMenu1.MenuItems.Add(mnuDel)
                If Not copyNode Is Nothing Then
                    If _object.CanPaste(copyNode) Then
                        ContextMenu1.MenuItems.Add(mnuPaste)
                    End If
                End If
                ContextMenu1.MenuItems.Add(mnuMoveUp)
                ContextMenu1.MenuItems.Add(mnuMoveDn)
                If (TypeOf (_object) Is StateSwitchDesc) Or (TypeOf (_object) Is LodSwitchDesc) Or (TypeOf (_object) Is GroupDesc) Or (TypeOf (_object) Is tdo) Or (TypeOf (_object) Is AnimatedTransformDesc) Or (TypeOf (_object) Is BillBoardDesc) Or (TypeOf (_object) Is PointLightDesc) Or (TypeOf (_object) Is SelfLightingDesc) Or (TypeOf (_object) Is TransformDesc) Then
                    ContextMenu1.MenuItems.Add(mnuNewStateSwitchDesc)
                    ContextMenu1.MenuItems.Add(mnuNewLodDesc)
                    ContextMenu1.MenuItems.Add(mnuNewGroupDesc)
                    ContextMenu1.MenuItems.Add(mnuNewEmptyDesc)
                    ContextMenu1.MenuItems.Add(mnuImportShapeDesc)
                    ContextMenu1.MenuItems.Add(mnuNewLinkDesc)
                End If
                If TypeOf (_object) Is ShapeDesc Then
                    ContextMenu1.MenuItems.Add(mnuExportX)
                End If
                If TypeOf (_object) Is LinkDesc Then
                    ContextMenu1.MenuItems.Add(mnuLinkRefresh)
                End If
                If TypeOf (_object) Is StateSwitchDesc Then
                    ContextMenu1.MenuItems.Add(mnuAddStateValue)
                End If
                If TypeOf (_object) Is LodSwitchDesc Then
                    ContextMenu1.MenuItems.Add(mnuAddSwitchValue)
                End If
                ContextMenu1.MenuItems.Add(mnuLoadAllLinks)
                ContextMenu1.MenuItems.Add(mnuUnLoadAllLinks)
                ContextMenu1.MenuItems.Add(mnuSetAllRefToZero)
                'These types get no context menu
                If (TypeOf (_object) Is ApperanceDesc) Or (TypeOf (_object) Is TextureDesc) Or (TypeOf (_object) Is GeometeryDesc) Or (TypeOf (_object) Is PlainVertexListDesc) Or (TypeOf (_object) Is RegionMorphDesc) Or (TypeOf (_object) Is MorphedVar) Then
                    ContextMenu1.MenuItems.Clear()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads another 3DO XML file whose root is named tdo and imports its top-level ShapeDescriptor
    ''' and GroupDescriptor elements under the given object, skipping other element names. When the
    ''' target is the document root, only the first child node is considered. The device is disposed
    ''' before the dialog and rebuilt afterwards whether or not anything was imported, then the
    ''' object's geometry is rebuilt and drawn.
    ''' </summary>
    Public Sub importShape(ByVal _object As Object)
        If _object Is Nothing Then
            Return
        End If
        Dim shape As ShapeDesc
        Dim grp As GroupDesc
        Dim node As System.Xml.XmlNode
        Dim doc As System.Xml.XmlDocument
        Dim child As System.Xml.XmlNode
        Dim xChild As System.Xml.XmlNode
        Dim openFileDialog As System.Windows.Forms.OpenFileDialog

        Try
            ' Dispose of the current device as we are going to create a new one
            If Not device Is Nothing Then
                device.Dispose()
                device = Nothing
            End If
            node = _object.GetXmlNode()
            openFileDialog = New OpenFileDialog()
            openFileDialog.InitialDirectory = utils.GetFilePath()
            openFileDialog.Filter = "3DO Shape files (*.xml)|*.xml|All files (*.*)|*.*"
            openFileDialog.FilterIndex = 1
            openFileDialog.RestoreDirectory = True
            If (openFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                'File choosen, load
                If System.IO.File.Exists(openFileDialog.FileName) Then
                    doc = New System.Xml.XmlDocument()
                    doc.Load(openFileDialog.FileName)
                    child = doc.DocumentElement
                    If child.LocalName = "tdo" Then
                        child = child.FirstChild
                        While Not (child Is Nothing)
                            ' Each child is cloned and imported into the target's document. node
                            ' then refers to the imported copy, whose OwnerDocument is still the
                            ' target document, so later iterations import into the same place.
                            xChild = child.Clone()
                            node = node.OwnerDocument.ImportNode(xChild, True)
                            If node.LocalName = "ShapeDescriptor" Then
                                shape = New ShapeDesc(node)
                                _object.newChild(shape)
                            End If
                            If node.LocalName = "GroupDescriptor" Then
                                grp = New GroupDesc(node)
                                _object.newChild(grp)
                            End If
                            If TypeOf (_object) Is tdo Then Exit While
                            ' next
                            child = child.NextSibling
                        End While

                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Error Occured: " & ex.Message & "Source: " & ex.Source, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
        End Try
        ' Runs after the Try even after a cancel or an error, so the preview always comes back.
        InitializeGraphics()
        pause = True
        _object.CreateGeometry(device)
        objectRadius = _object.GetRadius()
        pause = False
        Render()
    End Sub
#End Region
#Region "frm file menu"
    Private Sub FileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileNew.Click
        newTdo()
    End Sub
    Private Sub FileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileOpen.Click
        Opentdo()
    End Sub
    ''' <summary>
    ''' Saves to the document's current file and clears the dirty flag; Me_Closing calls this with
    ''' Nothing arguments when the user answers Yes.
    ''' </summary>
    Private Sub FileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileSave.Click
        Me.Cursor = Cursors.WaitCursor
        If Not Me.tdo Is Nothing Then
            Me.tdo.Save()
            bDirty = False
        Else
            MsgBox("Nothing to save.")
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub FileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileExit.Click
        Me.Close()
    End Sub
#End Region
#Region "frm view menu"
    ''' <summary>
    ''' With a device in place it only redraws. Without one it creates the device, rebuilds the
    ''' current node's geometry and resets the arc-ball radius before drawing.
    ''' </summary>
    Private Sub ViewRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewRefresh.Click
        If Not device Is Nothing Then
        Else
            InitializeGraphics()
            If Not curNode Is Nothing Then
                Dim _object As Object
                _object = curNode.Tag
                If Not _object Is Nothing And Not device Is Nothing Then
                    _object.CreateGeometry(device)
                    objectRadius = _object.GetRadius()
                    arcBall.Radius = objectRadius
                End If
            End If
        End If
        Render()
    End Sub
#End Region
#Region "frm help menu"
    Private Sub HelpAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpAbout.Click
        Dim about As New frmAbout()
        about.ShowDialog(Me)
    End Sub
#End Region


    Private Sub frmXMLToThreedo_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' When the form size changes, dispose the device and ground buffers,
        ' resize the controls, then recreate the graphics and render again
        If Not device Is Nothing Then
            device.Dispose()
            device = Nothing
        End If
        If Not groundVertexBuffer Is Nothing Then
            groundVertexBuffer.Dispose()
            groundVertexBuffer = Nothing
            groundIndexBuffer.Dispose()
            groundIndexBuffer = Nothing
        End If

        ' resize the controls, unless the form is minimized
        If Me.StatusBar1.Top > 0 Then
            ' The preview panel stretches to the form's right edge and down to the status bar, the
            ' side panel reaches down to the status bar, and the status bar spans the form's
            ' width.
            Me.pb3d.Height = StatusBar1.Top - pb3d.Top
            Me.pb3d.Width = Me.Width - pb3d.Left
            Me.Panel1.Height = StatusBar1.Top - Panel1.Top
            Me.StatusBar1.Width = Me.Width

        End If
        ' InitializeGraphics reads the panel's new client size for the back buffer, so it must run
        ' after the controls are resized.
        InitializeGraphics()
        If Not curNode Is Nothing Then
            Dim _object As Object
            _object = curNode.Tag
            If Not _object Is Nothing And Not device Is Nothing Then
                _object.CreateGeometry(device)
                objectRadius = _object.GetRadius()
                arcBall.Radius = objectRadius
            End If
        End If
        Render()
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' One wheel notch reports a Delta of 120, so each notch changes zoom by 1: from 3, one
        ' notch forward gives 4 and one notch back gives 2. The result is held between 0 and 500.
        zoom = zoom + (e.Delta / 120)
        If zoom > 500 Then
            zoom = 500
        End If
        If zoom <= 0 Then
            zoom = 0
        End If
        Render()
    End Sub

    Private Sub pb3d_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pb3d.MouseMove
        ' Redraws on every mouse move over the panel, so changes to the arc ball's matrices appear
        ' while the mouse moves.
        Render()
    End Sub
    ''' <summary>
    ''' Opens the compile dialog with the current XML file name and the last target name. After the
    ''' dialog closes, it keeps the target name the user left in it for the next compile.
    ''' </summary>
    Public Sub compile()
        Dim form As New frmTalrerix()
        ' The dialog's own Load fills both boxes from its saved settings; this handler runs after it,
        ' so the names handed in are the ones shown.
        AddHandler form.Load, Sub(sender As Object, e As EventArgs)
                                  form.txtXmlFile.Text = filename
                                  form.txtSaveFile.Text = tdofilename
                              End Sub
        form.ShowDialog(Me)

        tdofilename = form.txtSaveFile.Text
        form.Dispose()
    End Sub
    ''' <summary>
    ''' Writes the current shape to a DirectX .x file chosen by the user. Cancelling writes nothing,
    ''' and errors show a generic message.
    ''' </summary>
    Private Sub mnuExportX_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' output to DirectX .x format
        Dim _object As Object

        If Not curNode.Tag Is Nothing Then
            Try
                _object = curNode.Tag
                Dim saveFileDialog As New SaveFileDialog()
                saveFileDialog.InitialDirectory = utils.GetFilePath()
                saveFileDialog.Filter = "DirectX files (*.x)|*.x|All files (*.*)|*.*"
                saveFileDialog.FilterIndex = 1
                saveFileDialog.RestoreDirectory = True
                If (saveFileDialog.ShowDialog = DialogResult.OK) Then ' get a result for the .x filename
                    _object.ExportX(saveFileDialog.FileName)
                End If
            Catch ex As Exception
                MsgBox("Error Occured")
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The link is refreshed and rebuilt only when a device exists; without one, the click just
    ''' calls Render, which returns early.
    ''' </summary>
    Private Sub mnuLinkRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Reload the link and rebuild its geometry
        Dim _object As Object
        If Not curNode.Tag Is Nothing Then
            Try
                If Not curNode Is Nothing Then
                    _object = curNode.Tag
                    If Not _object Is Nothing And Not device Is Nothing Then
                        _object.LinkRefresh(True)
                        _object.CreateGeometry(device)
                        objectRadius = _object.GetRadius()
                    End If
                End If
                Render()
            Catch ex As Exception
                MsgBox("Error Occured" & ex.ToString())
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Adds a new link descriptor under the current object in the same steps as the other
    ''' new-descriptor items; double-clicking a link's property later picks its file.
    ''' </summary>
    Private Sub mnuNewLinkDesc_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'New link
        Dim _object As Object
        Dim desc As LinkDesc
        Dim node As System.Xml.XmlNode
        Try
            If Not curNode.Tag Is Nothing Then
                _object = curNode.Tag
                node = _object.GetXmlNode()
                desc = New LinkDesc(node.OwnerDocument)        'new XML node given 3do root
                If Not desc Is Nothing Then
                    bDirty = True
                    _object.newChild(desc)
                    lv1.Items.Clear()
                    lv1.BeginUpdate()
                    If Not _object Is Nothing Then
                        _object.LoadListView(lv1)
                    End If
                    lv1.EndUpdate()
                End If
            End If
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a state value through newState; the context menu offers this item only for
    ''' StateSwitchDesc nodes.
    ''' </summary>
    Private Sub mnuAddStateValue_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'New StateElem
        Dim _object As Object
        Dim desc As StateElem
        Dim node As System.Xml.XmlNode
        Try
            If Not curNode.Tag Is Nothing Then
                _object = curNode.Tag
                node = _object.GetXmlNode()
                desc = New StateElem(node.OwnerDocument)        'new XML node given 3do root
                If Not desc Is Nothing Then
                    bDirty = True
                    _object.newState(desc)
                    lv1.Items.Clear()
                    lv1.BeginUpdate()
                    If Not _object Is Nothing Then
                        _object.LoadListView(lv1)
                    End If
                    lv1.EndUpdate()
                End If
            End If
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a LOD value through newSwitch and is offered only for LodSwitchDesc nodes. The dirty
    ''' flag is set before the value is built, so a failure still marks the document as changed.
    ''' </summary>
    Private Sub mnuAddSwitchValue_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _object As Object
        Dim tmp As LodElem
        Dim node As System.Xml.XmlNode
        Try
            If Not curNode.Tag Is Nothing Then
                _object = curNode.Tag
                bDirty = True
                node = _object.GetXmlNode()
                tmp = New LodElem(node.OwnerDocument)
                If Not tmp Is Nothing Then
                    _object.newSwitch(tmp)
                    lv1.Items.Clear()
                    lv1.BeginUpdate()
                    If Not _object Is Nothing Then
                        _object.LoadListView(lv1)
                    End If
                    lv1.EndUpdate()
                End If
            End If
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the ground vertex buffer row by row with a grid of GroundGridSize + 1 vertices per
    ''' side, centred on the origin in X and Y, at the Z height from settings. With the defaults, j
    ''' = 0 gives X = 20 × (0 − 0.5) = −10 and j = 8 gives +10. The texture coordinate runs from 0
    ''' to 32, so the texture repeats 32 times per side. The four corners are then recorded in a, b,
    ''' c and d.
    ''' </summary>
    Private Sub CreateGround(ByVal sender As Object, ByVal e As EventArgs)
        Dim i As Integer
        Dim j As Integer
        Dim vb As VertexBuffer
        vb = CType(sender, VertexBuffer)
        'lock the ground plane data structure
        Dim data() As ColorVertex = CType(vb.Lock _
          (0, LockFlags.None), ColorVertex())
        Dim index As Integer = 0
        For i = 0 To GroundGridSize
            For j = 0 To GroundGridSize
                data(index).v.X = GroundWidth * (CSng(j) / GroundGridSize - 0.5F)
                data(index).v.Y = GroundHeight * (CSng(i) / GroundGridSize - 0.5F)
                data(index).v.Z = utils.GetPlaneZ()
                data(index).color = GroundColor
                data(index).tu = CSng(j * GroundTile) / GroundGridSize
                data(index).tv = CSng(i * GroundTile) / GroundGridSize
                ' next vertex
                index = index + 1
            Next j
        Next i
        vb.Unlock()
        ' Set up the corners for the clipping
        a = data(0).v
        b = data((GroundGridSize)).v
        ' After both loops, i and j each equal GroundGridSize + 1, so i × j is the vertex count.
        ' For a size of 8, c = data(81 − 9) = data(72), the first vertex of the last row, d =
        ' data(80) is the last vertex, and b = data(8) ends the first row.
        c = data((i * j - GroundGridSize - 1)).v
        d = data((i * j - 1)).v
    End Sub

    ''' <summary>
    ''' Writes two triangles per grid cell, six indices each, row by row. For cell (i, j) the cell's
    ''' first vertex is j + i × (GroundGridSize + 1). With the default size, cell (0, 0) gives
    ''' triangles 9, 0, 1 and 10, 9, 1, which share the edge from 9 to 1. The total written equals
    ''' numGroundIndices, which is 384 for the default.
    ''' </summary>
    Private Sub CreateGroundIndex(ByVal sender As Object, ByVal e As EventArgs)
        Dim i As Integer
        Dim j As Integer
        Dim gridSize As Integer
        Dim ib As IndexBuffer
        ib = CType(sender, IndexBuffer)
        Dim data() As Int16 = CType(ib.Lock _
          (0, LockFlags.None), Int16())
        Dim index As Integer = 0
        For i = 0 To GroundGridSize - 1
            For j = 0 To GroundGridSize - 1
                gridSize = j + i * (GroundGridSize + 1)
                data(index) = gridSize + 0 + (GroundGridSize + 1)
                index = index + 1
                data(index) = gridSize + 0
                index = index + 1
                data(index) = gridSize + 1
                index = index + 1
                data(index) = gridSize + 1 + (GroundGridSize + 1)
                index = index + 1
                data(index) = gridSize + 0 + (GroundGridSize + 1)
                index = index + 1
                data(index) = gridSize + 1
                index = index + 1
            Next
        Next
        ib.Unlock()
    End Sub

#Region "STRUCTURES"
    ''' <summary>
    ''' Vertex layout for the ground grid. The field order must match Format: position, then diffuse
    ''' colour, then one pair of texture coordinates, because Direct3D reads the buffer in that
    ''' order.
    ''' </summary>
    Public Structure ColorVertex
        Public v As Vector3
        Public color As Integer
        Public tu, tv As Single
        Public Const Format As VertexFormats = VertexFormats.Position Or VertexFormats.Diffuse Or VertexFormats.Texture1
    End Structure
#End Region

    ''' <summary>
    ''' Saves under a new name, retitles the form, stores the folder for later dialogs and updates
    ''' filename, so compile then starts from the new file. The dirty flag is cleared before SaveAs
    ''' runs.
    ''' </summary>
    Private Sub FileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileSaveAs.Click
        Dim saveFileDialog As New SaveFileDialog()
        saveFileDialog.InitialDirectory = utils.GetFilePath()
        saveFileDialog.Filter = "3DO XML files (*.xml)|*.xml|All files (*.*)|*.*"
        saveFileDialog.FilterIndex = 1
        saveFileDialog.RestoreDirectory = True
        Dim resp As DialogResult = saveFileDialog.ShowDialog

        If resp = DialogResult.OK Then ' New Filename was selected 
            Me.Cursor = Cursors.WaitCursor
            If Not Me.tdo Is Nothing Then
                bDirty = False
                Me.tdo.SaveAs(saveFileDialog.FileName)
                Me.Text = "MX: " & saveFileDialog.FileName
                Dim filePath As String = System.IO.Path.GetDirectoryName(saveFileDialog.FileName)
                utils.SaveFilePath(filePath)
                filename = saveFileDialog.FileName
            Else
                MsgBox("Nothing to save.")
            End If
            Me.Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' After a confirmation, calls LinkRefresh(True) on the current object, then rebuilds and
    ''' redraws its geometry. It needs a device and does nothing without one.
    ''' </summary>
    Private Sub mnuLoadAllLinks_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Attention has to be paid to memory usage 
        Dim _object As Object
        Try
            If Not curNode.Tag Is Nothing Then
                _object = curNode.Tag
                If Not _object Is Nothing And Not device Is Nothing Then
                    If MsgBox("This process may take quite a bit of memory. Are you sure?", MsgBoxStyle.YesNo, "MX:Load All Children Links") = MsgBoxResult.Yes Then
                        _object.LinkRefresh(True)
                        _object.CreateGeometry(device)
                        objectRadius = _object.GetRadius()
                        Render()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    ''' <summary>
    ''' Works like loading but passes False to LinkRefresh and asks for no confirmation.
    ''' </summary>
    Private Sub mnuUnLoadAllLinks_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'unload all links
        Dim _object As Object
        Try
            If Not curNode.Tag Is Nothing Then
                _object = curNode.Tag
                If Not _object Is Nothing And Not device Is Nothing Then
                    _object.LinkRefresh(False)
                    _object.CreateGeometry(device)
                    objectRadius = _object.GetRadius()
                    Render()
                End If
            End If
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    ''' <summary>
    ''' Calls SetRefToZero on the current object; no redraw or geometry rebuild follows.
    ''' </summary>
    Private Sub mnuSetAllRefToZero_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not curNode.Tag Is Nothing Then
                Dim _object As Object = curNode.Tag
                If Not _object Is Nothing Then
                    _object.SetRefToZero()
                End If
            End If
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    ''' <summary>
    ''' Answers the device's resizing event. Minimizing sets bMin, which stops Render, and drops the
    ''' device. Any other resize with a live device rebuilds the device, the ground buffers and the
    ''' current node's geometry, then redraws. When no device exists, nothing is rebuilt here.
    ''' </summary>
    Public Sub EnvironmentResized(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Handle minimised windows
        If WindowState = FormWindowState.Minimized Then
            bMin = True
            If Not device Is Nothing Then
                device.Dispose()
            End If
            device = Nothing
            Return
        Else
            bMin = False
            If Not device Is Nothing Then
                device.Dispose()
                device = Nothing
                If Not groundVertexBuffer Is Nothing Then
                    groundVertexBuffer.Dispose()
                    groundVertexBuffer = Nothing
                    groundIndexBuffer.Dispose()
                    groundIndexBuffer = Nothing
                End If
                InitializeGraphics()
                If Not curNode Is Nothing Then
                    Dim _object As Object = curNode.Tag
                    If Not _object Is Nothing Then
                        _object.CreateGeometry(device)
                        objectRadius = _object.GetRadius()
                        arcBall.Radius = objectRadius
                    End If
                End If
                Render()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Flips the rear-end damage flag and shows it as the menu check mark. When there is a node
    ''' object and a device, the geometry is rebuilt and redrawn. The damage-part and damage-level
    ''' items below follow the same steps with their own flags.
    ''' </summary>
    Private Sub rend_damage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rend_damage.Click
        bDamageRearend = Not bDamageRearend
        ' CBool turns the boxed Object flag into the Boolean that Checked needs.
        Me.rend_damage.Checked = CBool(bDamageRearend)
        ' rebuild the geometry and repaint
        If Not curNode.Tag Is Nothing Then
            Dim _object As Object = curNode.Tag
            If (Not _object Is Nothing) And (Not device Is Nothing) Then
                _object.CreateGeometry(device)
                objectRadius = _object.GetRadius()
                Render()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Grill damage flag, handled in the same steps as rend_damage_Click.
    ''' </summary>
    Private Sub grill_damage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grill_damage.Click
        bDamageGrill = Not bDamageGrill
        Me.grill_damage.Checked = CBool(bDamageGrill)
        If Not curNode.Tag Is Nothing Then
            Dim _object As Object = curNode.Tag
            If (Not _object Is Nothing) And (Not device Is Nothing) Then
                _object.CreateGeometry(device)
                objectRadius = _object.GetRadius()
                Render()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Hood damage flag, handled in the same steps as rend_damage_Click.
    ''' </summary>
    Private Sub hood_damage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hood_damage.Click
        bDamageHood = Not bDamageHood
        Me.hood_damage.Checked = CBool(bDamageHood)
        If Not curNode.Tag Is Nothing Then
            Dim _object As Object = curNode.Tag
            If (Not _object Is Nothing) And (Not device Is Nothing) Then
                _object.CreateGeometry(device)
                objectRadius = _object.GetRadius()
                Render()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Corner damage flag, handled in the same steps as rend_damage_Click.
    ''' </summary>
    Private Sub Corners_damage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Corners_damage.Click
        bDamageCorners = Not bDamageCorners
        Me.Corners_damage.Checked = CBool(bDamageCorners)
        If Not curNode.Tag Is Nothing Then
            Dim _object As Object = curNode.Tag
            If (Not _object Is Nothing) And (Not device Is Nothing) Then
                _object.CreateGeometry(device)
                objectRadius = _object.GetRadius()
                Render()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chassis damage flag, handled in the same steps as rend_damage_Click.
    ''' </summary>
    Private Sub chassis_damage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chassis_damage.Click
        bDamageChassis = Not bDamageChassis
        Me.chassis_damage.Checked = CBool(bDamageChassis)
        If Not curNode.Tag Is Nothing Then
            Dim _object As Object = curNode.Tag
            If (Not _object Is Nothing) And (Not device Is Nothing) Then
                _object.CreateGeometry(device)
                objectRadius = _object.GetRadius()
                Render()
            End If
        End If
    End Sub

    ''' <summary>
    ''' DamageLevel24 flag, toggled and applied like the damage-part flags above.
    ''' </summary>
    Private Sub damage_24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles damage_24.Click
        DamageLevel24 = Not DamageLevel24
        Me.damage_24.Checked = CBool(DamageLevel24)
        If Not curNode.Tag Is Nothing Then
            Dim _object As Object = curNode.Tag
            If (Not _object Is Nothing) And (Not device Is Nothing) Then
                _object.CreateGeometry(device)
                objectRadius = _object.GetRadius()
                Render()
            End If
        End If
    End Sub

    ''' <summary>
    ''' DamageLevel16 flag, toggled and applied like the damage-part flags above.
    ''' </summary>
    Private Sub damage_16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles damage_16.Click
        DamageLevel16 = Not DamageLevel16
        Me.damage_16.Checked = CBool(DamageLevel16)
        If Not curNode.Tag Is Nothing Then
            Dim _object As Object = curNode.Tag
            If (Not _object Is Nothing) And (Not device Is Nothing) Then
                _object.CreateGeometry(device)
                objectRadius = _object.GetRadius()
                Render()
            End If
        End If
    End Sub

    ''' <summary>
    ''' DamageLevel8 flag, toggled and applied like the damage-part flags above.
    ''' </summary>
    Private Sub Damage_8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Damage_8.Click
        DamageLevel8 = Not DamageLevel8
        Me.Damage_8.Checked = CBool(DamageLevel8)
        If Not curNode.Tag Is Nothing Then
            Dim _object As Object = curNode.Tag
            If (Not _object Is Nothing) And (Not device Is Nothing) Then
                _object.CreateGeometry(device)
                objectRadius = _object.GetRadius()
                Render()
            End If
        End If
    End Sub

    ''' <summary>
    ''' DamageLevel0 flag, toggled and applied like the damage-part flags above.
    ''' </summary>
    Private Sub damage_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles damage_0.Click
        DamageLevel0 = Not DamageLevel0
        Me.damage_0.Checked = CBool(DamageLevel0)
        If Not curNode.Tag Is Nothing Then
            Dim _object As Object = curNode.Tag
            If (Not _object Is Nothing) And (Not device Is Nothing) Then
                _object.CreateGeometry(device)
                objectRadius = _object.GetRadius()
                Render()
            End If
        End If
    End Sub

End Class
