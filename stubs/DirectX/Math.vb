' Stand-in for the math types of Managed DirectX (Microsoft.DirectX: Vector3, Matrix, Quaternion,
' Plane) and its DirectXException: only the members that the project calls, with plain
' Direct3D conventions (row vectors, left-handed).
Namespace Microsoft.DirectX

    Public Class DirectXException
        Inherits System.Exception
    End Class

    Public Structure Vector3
        Public X, Y, Z As Single

        Public Sub New(ByVal valueX As Single, ByVal valueY As Single, ByVal valueZ As Single)
            X = valueX
            Y = valueY
            Z = valueZ
        End Sub

        Public Sub Add(ByVal source As Vector3)
            X += source.X
            Y += source.Y
            Z += source.Z
        End Sub

        Public Sub Multiply(ByVal s As Single)
            X *= s
            Y *= s
            Z *= s
        End Sub

        Public Shared Function Multiply(ByVal source As Vector3, ByVal s As Single) As Vector3
            Return New Vector3(source.X * s, source.Y * s, source.Z * s)
        End Function

        Public Shared Function Normalize(ByVal source As Vector3) As Vector3
            Dim length As Single = CSng(Math.Sqrt(Dot(source, source)))
            If length = 0 Then Return source
            Return Multiply(source, 1.0F / length)
        End Function

        Public Shared Function TransformNormal(ByVal source As Vector3, ByVal m As Matrix) As Vector3
            Return New Vector3(source.X * m.M11 + source.Y * m.M21 + source.Z * m.M31, _
                               source.X * m.M12 + source.Y * m.M22 + source.Z * m.M32, _
                               source.X * m.M13 + source.Y * m.M23 + source.Z * m.M33)
        End Function

        Friend Shared Function Subtract(ByVal left As Vector3, ByVal right As Vector3) As Vector3
            Return New Vector3(left.X - right.X, left.Y - right.Y, left.Z - right.Z)
        End Function

        Friend Shared Function Dot(ByVal left As Vector3, ByVal right As Vector3) As Single
            Return left.X * right.X + left.Y * right.Y + left.Z * right.Z
        End Function

        Friend Shared Function Cross(ByVal left As Vector3, ByVal right As Vector3) As Vector3
            Return New Vector3(left.Y * right.Z - left.Z * right.Y, _
                               left.Z * right.X - left.X * right.Z, _
                               left.X * right.Y - left.Y * right.X)
        End Function
    End Structure

    Public Structure Quaternion
        Public X, Y, Z, W As Single

        Public Shared Function RotationYawPitchRoll(ByVal yaw As Single, ByVal pitch As Single, ByVal roll As Single) As Quaternion
            Dim sy As Double = Math.Sin(yaw / 2), cy As Double = Math.Cos(yaw / 2)
            Dim sp As Double = Math.Sin(pitch / 2), cp As Double = Math.Cos(pitch / 2)
            Dim sr As Double = Math.Sin(roll / 2), cr As Double = Math.Cos(roll / 2)
            Dim q As Quaternion
            q.X = CSng(cy * sp * cr + sy * cp * sr)
            q.Y = CSng(sy * cp * cr - cy * sp * sr)
            q.Z = CSng(cy * cp * sr - sy * sp * cr)
            q.W = CSng(cy * cp * cr + sy * sp * sr)
            Return q
        End Function
    End Structure

    Public Structure Plane
        Public A, B, C, D As Single

        ''' <summary>The plane through three points, its normal (A, B, C) of unit length.</summary>
        Public Shared Function FromPoints(ByVal point1 As Vector3, ByVal point2 As Vector3, ByVal point3 As Vector3) As Plane
            Dim n As Vector3 = Vector3.Normalize(Vector3.Cross(Vector3.Subtract(point2, point1), Vector3.Subtract(point3, point1)))
            Dim p As Plane
            p.A = n.X
            p.B = n.Y
            p.C = n.Z
            p.D = -Vector3.Dot(n, point1)
            Return p
        End Function
    End Structure

    Public Structure Matrix
        Public M11, M12, M13, M14 As Single
        Public M21, M22, M23, M24 As Single
        Public M31, M32, M33, M34 As Single
        Public M41, M42, M43, M44 As Single

        Public Shared ReadOnly Property Identity() As Matrix
            Get
                Return Scaling(1, 1, 1)
            End Get
        End Property

        Public Shared Function Translation(ByVal x As Single, ByVal y As Single, ByVal z As Single) As Matrix
            Dim m As Matrix = Identity
            m.M41 = x
            m.M42 = y
            m.M43 = z
            Return m
        End Function

        Public Shared Function Scaling(ByVal x As Single, ByVal y As Single, ByVal z As Single) As Matrix
            Dim m As Matrix
            m.M11 = x
            m.M22 = y
            m.M33 = z
            m.M44 = 1
            Return m
        End Function

        Public Shared Function RotationYawPitchRoll(ByVal yaw As Single, ByVal pitch As Single, ByVal roll As Single) As Matrix
            Return RotationQuaternion(Quaternion.RotationYawPitchRoll(yaw, pitch, roll))
        End Function

        Public Shared Function LookAtLH(ByVal cameraPosition As Vector3, ByVal cameraTarget As Vector3, ByVal cameraUpVector As Vector3) As Matrix
            Dim zAxis As Vector3 = Vector3.Normalize(Vector3.Subtract(cameraTarget, cameraPosition))
            Dim xAxis As Vector3 = Vector3.Normalize(Vector3.Cross(cameraUpVector, zAxis))
            Dim yAxis As Vector3 = Vector3.Cross(zAxis, xAxis)
            Dim m As Matrix = FromRows(xAxis, yAxis, zAxis, New Vector3(0, 0, 0))
            m = Transpose(m)
            m.M41 = -Vector3.Dot(xAxis, cameraPosition)
            m.M42 = -Vector3.Dot(yAxis, cameraPosition)
            m.M43 = -Vector3.Dot(zAxis, cameraPosition)
            m.M44 = 1
            Return m
        End Function

        Public Shared Function PerspectiveFovLH(ByVal fieldOfViewY As Single, ByVal aspectRatio As Single, ByVal znearPlane As Single, ByVal zfarPlane As Single) As Matrix
            Dim yScale As Single = CSng(1 / Math.Tan(fieldOfViewY / 2))
            Dim m As Matrix
            m.M11 = yScale / aspectRatio
            m.M22 = yScale
            m.M33 = zfarPlane / (zfarPlane - znearPlane)
            m.M34 = 1
            m.M43 = -znearPlane * zfarPlane / (zfarPlane - znearPlane)
            Return m
        End Function

        ''' <summary>
        ''' The elimination runs in Double and is rounded to Single at the end, so results can
        ''' differ slightly from the single-precision D3DX inverse.
        ''' </summary>
        Public Shared Function Invert(ByVal source As Matrix) As Matrix
            ' Gauss-Jordan elimination with partial pivoting.
            Dim a(,) As Double = source.ToArray(), r(,) As Double = Identity.ToArray()
            For col As Integer = 0 To 3
                Dim pivot As Integer = col
                For row As Integer = col + 1 To 3
                    If Math.Abs(a(row, col)) > Math.Abs(a(pivot, col)) Then pivot = row
                Next
                If a(pivot, col) = 0 Then Throw New ArgumentException("The matrix cannot be inverted.")
                For k As Integer = 0 To 3
                    Dim t As Double = a(col, k) : a(col, k) = a(pivot, k) : a(pivot, k) = t
                    t = r(col, k) : r(col, k) = r(pivot, k) : r(pivot, k) = t
                Next
                Dim f As Double = a(col, col)
                For k As Integer = 0 To 3
                    a(col, k) /= f
                    r(col, k) /= f
                Next
                For row As Integer = 0 To 3
                    If row <> col Then
                        f = a(row, col)
                        For k As Integer = 0 To 3
                            a(row, k) -= f * a(col, k)
                            r(row, k) -= f * r(col, k)
                        Next
                    End If
                Next
            Next
            Return FromArray(r)
        End Function

        ''' <summary>Sets this matrix to this times source.</summary>
        Public Sub Multiply(ByVal source As Matrix)
            Assign(Product(Me, source))
        End Sub

        ''' <summary>Sets this matrix to the reflection about the plane.</summary>
        Public Sub Reflect(ByVal plane As Plane)
            Dim n As Vector3 = New Vector3(plane.A, plane.B, plane.C)
            Dim length As Single = CSng(Math.Sqrt(Vector3.Dot(n, n)))
            Dim a As Single = plane.A / length, b As Single = plane.B / length
            Dim c As Single = plane.C / length, d As Single = plane.D / length
            Assign(FromRows(New Vector3(1 - 2 * a * a, -2 * b * a, -2 * c * a), _
                          New Vector3(-2 * a * b, 1 - 2 * b * b, -2 * c * b), _
                          New Vector3(-2 * a * c, -2 * b * c, 1 - 2 * c * c), _
                          New Vector3(-2 * a * d, -2 * b * d, -2 * c * d)))
        End Sub

        ''' <summary>Sets this matrix to scaling, then rotation about rotationCenter, then translation.</summary>
        Public Sub AffineTransformation(ByVal scaling As Single, ByVal rotationCenter As Vector3, ByVal rotation As Quaternion, ByVal translation As Vector3)
            Dim m As Matrix = Matrix.Scaling(scaling, scaling, scaling)
            m = Product(m, Matrix.Translation(-rotationCenter.X, -rotationCenter.Y, -rotationCenter.Z))
            m = Product(m, RotationQuaternion(rotation))
            m = Product(m, Matrix.Translation(rotationCenter.X, rotationCenter.Y, rotationCenter.Z))
            Assign(Product(m, Matrix.Translation(translation.X, translation.Y, translation.Z)))
        End Sub

        Private Sub Assign(ByVal source As Matrix)
            M11 = source.M11 : M12 = source.M12 : M13 = source.M13 : M14 = source.M14
            M21 = source.M21 : M22 = source.M22 : M23 = source.M23 : M24 = source.M24
            M31 = source.M31 : M32 = source.M32 : M33 = source.M33 : M34 = source.M34
            M41 = source.M41 : M42 = source.M42 : M43 = source.M43 : M44 = source.M44
        End Sub

        ''' <summary>
        ''' The product is summed in Double and rounded to Single only at the end, so results can
        ''' differ in the last bits from D3DX, which works in Single throughout.
        ''' </summary>
        Friend Shared Function Product(ByVal left As Matrix, ByVal right As Matrix) As Matrix
            Dim a(,) As Double = left.ToArray(), b(,) As Double = right.ToArray()
            Dim r(3, 3) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    For k As Integer = 0 To 3
                        r(i, j) += a(i, k) * b(k, j)
                    Next
                Next
            Next
            Return FromArray(r)
        End Function

        Private Shared Function RotationQuaternion(ByVal q As Quaternion) As Matrix
            Return FromRows(New Vector3(1 - 2 * (q.Y * q.Y + q.Z * q.Z), 2 * (q.X * q.Y + q.Z * q.W), 2 * (q.X * q.Z - q.Y * q.W)), _
                            New Vector3(2 * (q.X * q.Y - q.Z * q.W), 1 - 2 * (q.X * q.X + q.Z * q.Z), 2 * (q.Y * q.Z + q.X * q.W)), _
                            New Vector3(2 * (q.X * q.Z + q.Y * q.W), 2 * (q.Y * q.Z - q.X * q.W), 1 - 2 * (q.X * q.X + q.Y * q.Y)), _
                            New Vector3(0, 0, 0))
        End Function

        ''' <summary>An affine matrix from three rows and a translation row.</summary>
        Private Shared Function FromRows(ByVal row1 As Vector3, ByVal row2 As Vector3, ByVal row3 As Vector3, ByVal row4 As Vector3) As Matrix
            Dim m As Matrix
            m.M11 = row1.X : m.M12 = row1.Y : m.M13 = row1.Z
            m.M21 = row2.X : m.M22 = row2.Y : m.M23 = row2.Z
            m.M31 = row3.X : m.M32 = row3.Y : m.M33 = row3.Z
            m.M41 = row4.X : m.M42 = row4.Y : m.M43 = row4.Z
            m.M44 = 1
            Return m
        End Function

        Private Shared Function Transpose(ByVal source As Matrix) As Matrix
            Dim a(,) As Double = source.ToArray(), r(3, 3) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    r(i, j) = a(j, i)
                Next
            Next
            Return FromArray(r)
        End Function

        Private Function ToArray() As Double(,)
            Return New Double(,) {{M11, M12, M13, M14}, {M21, M22, M23, M24}, {M31, M32, M33, M34}, {M41, M42, M43, M44}}
        End Function

        Private Shared Function FromArray(ByVal a(,) As Double) As Matrix
            Dim m As Matrix
            m.M11 = CSng(a(0, 0)) : m.M12 = CSng(a(0, 1)) : m.M13 = CSng(a(0, 2)) : m.M14 = CSng(a(0, 3))
            m.M21 = CSng(a(1, 0)) : m.M22 = CSng(a(1, 1)) : m.M23 = CSng(a(1, 2)) : m.M24 = CSng(a(1, 3))
            m.M31 = CSng(a(2, 0)) : m.M32 = CSng(a(2, 1)) : m.M33 = CSng(a(2, 2)) : m.M34 = CSng(a(2, 3))
            m.M41 = CSng(a(3, 0)) : m.M42 = CSng(a(3, 1)) : m.M43 = CSng(a(3, 2)) : m.M44 = CSng(a(3, 3))
            Return m
        End Function
    End Structure

End Namespace
