' Stand-in for Managed Direct3D (Microsoft.DirectX.Direct3D): a device that keeps the states,
' transforms, lights and buffers that the project sets and draws nothing. Only the members
' that the project calls.
Imports System.ComponentModel

Namespace Microsoft.DirectX.Direct3D

    Public Enum DeviceType
        Hardware = 1
    End Enum

    <Flags()> Public Enum CreateFlags
        SoftwareVertexProcessing = &H20
    End Enum

    Public Enum Format
        Unknown = 0
    End Enum

    Public Enum DepthFormat
        D16 = 80
    End Enum

    Public Enum SwapEffect
        Discard = 1
    End Enum

    Public Enum PresentInterval
        Immediate = &H80000000
    End Enum

    <Flags()> Public Enum Usage
        None = 0
        [WriteOnly] = 8
    End Enum

    Public Enum Pool
        [Default] = 0
        Managed = 1
    End Enum

    <Flags()> Public Enum Filter
        Triangle = 4
        Mirror = &H20000
    End Enum

    <Flags()> Public Enum LockFlags
        None = 0
    End Enum

    <Flags()> Public Enum VertexFormats
        Position = 2
        Normal = &H10
        Diffuse = &H40
        Texture1 = &H100
        Texture3 = &H300
    End Enum

    Public Enum PrimitiveType
        TriangleList = 4
        TriangleStrip = 5
        TriangleFan = 6
    End Enum

    Public Enum TransformType
        World = 256
    End Enum

    <Flags()> Public Enum ClearFlags
        Target = 1
        ZBuffer = 2
    End Enum

    Public Enum Cull
        Clockwise = 2
    End Enum

    Public Enum FillMode
        WireFrame = 2
        Solid = 3
    End Enum

    Public Enum LightType
        Point = 1
        Directional = 3
    End Enum

    Public Enum TextureOperation
        Disable = 1
        SelectArg1 = 2
        Modulate = 4
    End Enum

    Public Enum TextureArgument
        Diffuse = 0
        TextureColor = 2
    End Enum

    Public Enum Blend
        SourceAlpha = 5
        InvSourceAlpha = 6
    End Enum

    Public Class PresentParameters
        Public Windowed As Boolean
        Public SwapEffect As SwapEffect
        Public EnableAutoDepthStencil As Boolean
        Public AutoDepthStencilFormat As DepthFormat
        Public BackBufferWidth As Integer
        Public BackBufferHeight As Integer
        Public BackBufferFormat As Format
        Public FullScreenRefreshRateInHz As Integer
        Public PresentationInterval As PresentInterval
        Public DeviceWindow As Control
    End Class

    Public Structure Material
        Public Diffuse As Color
        Public Ambient As Color
    End Structure

    Public Structure ExtendedMaterial
        Public Material3D As Material
        Public TextureFilename As String
    End Structure

    Public Class BlendCaps
        Public SupportsSourceAlpha As Boolean
        Public SupportsInverseSourceAlpha As Boolean
    End Class

    ''' <summary>What the device can do: this one blends nothing.</summary>
    Public Structure Caps
        Public SourceBlendCaps As BlendCaps
        Public DestinationBlendCaps As BlendCaps
    End Structure

    Public Class Light
        Public Type As LightType
        Public Diffuse As Color
        Public Position As Vector3
        Public Direction As Vector3
        Public Range As Single
        Public Attenuation1 As Single
        Public Enabled As Boolean

        Public Sub Commit()
        End Sub
    End Class

    Public Class ClipPlane
        Public Plane As Plane
    End Class

    Public Class ClipPlanes
        Private ReadOnly planes As New Dictionary(Of Integer, ClipPlane)
        Public Enabled As Boolean

        Default Public ReadOnly Property Item(ByVal index As Integer) As ClipPlane
            Get
                Return Device.Slot(planes, index)
            End Get
        End Property

        Public Sub EnableAll()
            Enabled = True
        End Sub

        Public Sub DisableAll()
            Enabled = False
        End Sub
    End Class

    Public Class RenderStates
        Public ZBufferEnable As Boolean
        Public ZBufferWriteEnable As Boolean
        Public CullMode As Cull
        Public Lighting As Boolean
        Public SpecularEnable As Boolean
        Public DitherEnable As Boolean
        Public FillMode As FillMode = FillMode.Solid
        Public Ambient As Color
        Public AlphaBlendEnable As Boolean
        Public SourceBlend As Blend
        Public DestinationBlend As Blend
    End Class

    Public Class TextureState
        Public AlphaOperation As TextureOperation
        Public ColorOperation As TextureOperation
        Public ColorArgument1 As TextureArgument
        Public ColorArgument2 As TextureArgument
    End Class

    Public Class Transforms
        Public World As Matrix = Matrix.Identity
        Public View As Matrix = Matrix.Identity
        Public Projection As Matrix = Matrix.Identity
    End Class

    Public Class Device
        Implements IDisposable

        ''' <summary>
        ''' Neither event is ever raised in this stub; a Managed Direct3D device raises them when
        ''' its window resizes and the device is reset.
        ''' </summary>
        Public Event DeviceReset As EventHandler
        Public Event DeviceResizing As CancelEventHandler

        Public ReadOnly PresentationParameters As PresentParameters
        Public ReadOnly RenderState As New RenderStates
        Public ReadOnly Transform As New Transforms
        Public ReadOnly ClipPlanes As New ClipPlanes
        Public ReadOnly DeviceCaps As Caps
        Public Material As Material
        Public VertexFormat As VertexFormats
        Public Indices As IndexBuffer
        Private ReadOnly lightList As New Dictionary(Of Integer, Light)
        Private ReadOnly stages As New Dictionary(Of Integer, TextureState)

        ''' <summary>
        ''' Adapter, device type, window and flags are ignored and creation never fails here, unlike
        ''' Direct3D, whose constructor throws when it cannot make the device.
        ''' </summary>
        Public Sub New(ByVal adapter As Integer, ByVal type As DeviceType, ByVal renderWindow As Control, ByVal behaviorFlags As CreateFlags, ByVal presentationParameters As PresentParameters)
            Me.PresentationParameters = presentationParameters
            DeviceCaps.SourceBlendCaps = New BlendCaps
            DeviceCaps.DestinationBlendCaps = New BlendCaps
        End Sub

        Public ReadOnly Property Lights(ByVal index As Integer) As Light
            Get
                Return Slot(lightList, index)
            End Get
        End Property

        Public ReadOnly Property TextureState(ByVal stage As Integer) As TextureState
            Get
                Return Slot(stages, stage)
            End Get
        End Property

        ''' <summary>The numbered light, stage or clip plane, made on first use.</summary>
        Friend Shared Function Slot(Of T As New)(ByVal slots As Dictionary(Of Integer, T), ByVal index As Integer) As T
            If Not slots.ContainsKey(index) Then slots(index) = New T
            Return slots(index)
        End Function

        ''' <summary>Sets the world transform to source times the current one.</summary>
        Public Sub MultiplyTransform(ByVal state As TransformType, ByVal source As Matrix)
            ' The state argument is ignored and only World changes, unlike Direct3D, which
            ' multiplies whichever transform the state names.
            Transform.World = Matrix.Product(source, Transform.World)
        End Sub

        Public Sub SetTexture(ByVal stage As Integer, ByVal texture As Texture)
        End Sub

        Public Sub SetStreamSource(ByVal streamNumber As Integer, ByVal streamData As VertexBuffer, ByVal offsetInBytes As Integer)
        End Sub

        Public Sub SetStreamSource(ByVal streamNumber As Integer, ByVal streamData As VertexBuffer, ByVal offsetInBytes As Integer, ByVal stride As Integer)
        End Sub

        ''' <summary>
        ''' Clear, the scene calls, the draw calls and Present do nothing here, so no image is ever
        ''' shown, unlike a real device, which renders to its window.
        ''' </summary>
        Public Sub Clear(ByVal flags As ClearFlags, ByVal color As Color, ByVal zdepth As Single, ByVal stencil As Integer)
        End Sub

        Public Sub BeginScene()
        End Sub

        Public Sub DrawPrimitives(ByVal primitiveType As PrimitiveType, ByVal startVertex As Integer, ByVal primitiveCount As Integer)
        End Sub

        Public Sub DrawIndexedPrimitives(ByVal primitiveType As PrimitiveType, ByVal baseVertex As Integer, ByVal minVertexIndex As Integer, ByVal numVertices As Integer, ByVal startIndex As Integer, ByVal primCount As Integer)
        End Sub

        Public Sub EndScene()
        End Sub

        Public Sub Present()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Texture
    End Class

    Public Class TextureLoader
        ''' <summary>A texture from an image file; a missing file throws.</summary>
        Public Shared Function FromFile(ByVal device As Device, ByVal srcFile As String) As Texture
            ' The file is only checked for existence, never read, so an unreadable or non-image
            ' file still gives a texture here, where the D3DX loader throws.
            If Not System.IO.File.Exists(srcFile) Then Throw New System.IO.FileNotFoundException(srcFile)
            Return New Texture
        End Function

        Public Shared Function FromFile(ByVal device As Device, ByVal srcFile As String, ByVal width As Integer, ByVal height As Integer, ByVal mipLevels As Integer, ByVal usage As Usage, ByVal format As Format, ByVal pool As Pool, ByVal filter As Filter, ByVal mipFilter As Filter, ByVal colorKey As Integer) As Texture
            ' Size, mip levels, usage, format, pool, filters and colour key are all ignored.
            Return FromFile(device, srcFile)
        End Function
    End Class

    ''' <summary>Holds its vertices or indices in an array of the element type, handed out by Lock.</summary>
    Public MustInherit Class DataBuffer
        Implements IDisposable

        Public Event Created As EventHandler
        Private ReadOnly data As Array

        Protected Sub New(ByVal typeVertexType As Type, ByVal numElements As Integer)
            data = Array.CreateInstance(typeVertexType, numElements)
        End Sub

        ''' <summary>
        ''' The offset and flags are ignored: every call returns the same whole backing array, so
        ''' writes reach the buffer even before Unlock, unlike Direct3D, which locks from the given
        ''' offset.
        ''' </summary>
        Public Function Lock(ByVal offsetToLock As Integer, ByVal flags As LockFlags) As Array
            Return data
        End Function

        Public Sub Unlock()
        End Sub

        Public Sub SetData(ByVal source As Object, ByVal lockAtOffset As Integer, ByVal flags As LockFlags)
            Dim values As Array = CType(source, Array)
            Array.Copy(values, 0, data, lockAtOffset, Math.Min(values.Length, data.Length - lockAtOffset))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class VertexBuffer
        Inherits DataBuffer

        Public Sub New(ByVal typeVertexType As Type, ByVal numVerts As Integer, ByVal device As Device, ByVal usage As Usage, ByVal vertexFormat As VertexFormats, ByVal pool As Pool)
            MyBase.New(typeVertexType, numVerts)
        End Sub
    End Class

    Public Class IndexBuffer
        Inherits DataBuffer

        Public Sub New(ByVal typeIndexType As Type, ByVal numberIndices As Integer, ByVal device As Device, ByVal usage As Usage, ByVal pool As Pool)
            MyBase.New(typeIndexType, numberIndices)
        End Sub
    End Class

    Public Class VertexInformation
        ''' <summary>The bytes of one vertex of the format.</summary>
        Public Shared Function GetFormatSize(ByVal vertexFormat As VertexFormats) As Integer
            Dim size As Integer = 0
            If (vertexFormat And VertexFormats.Position) <> 0 Then size += 12
            If (vertexFormat And VertexFormats.Normal) <> 0 Then size += 12
            If (vertexFormat And VertexFormats.Diffuse) <> 0 Then size += 4
            Return size + 8 * ((vertexFormat And &HF00) >> 8)
        End Function
    End Class

    Public Class CustomVertex
        Public Structure PositionTextured
            Public X, Y, Z, Tu, Tv As Single
            Public Const Format As VertexFormats = VertexFormats.Position Or VertexFormats.Texture1

            Public Sub SetPosition(ByVal value As Vector3)
                X = value.X
                Y = value.Y
                Z = value.Z
            End Sub
        End Structure
    End Class

    Public Class Mesh
    End Class

End Namespace
