Option Explicit On
Imports System.IO
Imports System.Math
Imports MathNet.Numerics
Imports AppShared
Imports AppShared.CoordGPS
Public Module Types

#Region "Costanti e variabili globali"
    Public ConversionediCosa As Boolean
#End Region

#Region "Geometria"
    'tipi per rappresentazione geometrica di 2D e 3D
    <Serializable()>
    Structure co2d ''set of two doubles to represent coords of single vertex in two dimensions
        Public x As Double
        Public y As Double
        ''' <summary>
        ''' Shared marker for an unset point. Test it with IsValid, since NaN never compares equal.
        ''' </summary>
        Public Shared InvalidCoordsPoint2D As co2d = New co2d(Double.NaN, Double.NaN)

        Public Sub New(x As Double, y As Double)
            Me.x = x
            Me.y = y
        End Sub

        '' same as 'new co2d(x,y)' but provided as method:
        ''this.setxy(x,y);
        Friend Sub setxy(ByVal _x As Double, ByVal _y As Double)
            x = _x
            y = _y
        End Sub
        Public Sub SetAllZero()
            x = 0
            y = 0
        End Sub
        Public Sub SetAllNaNs()
            x = Double.NaN
            y = Double.NaN
        End Sub

        ''Return true if both components of the 2D point are correctly set
        Public Function IsValid() As Boolean
            ' Only NaN counts as invalid; infinities pass.
            Return Not (Double.IsNaN(x) Or Double.IsNaN(y))
        End Function
        ''difference between two 2D points
        Public Function opSub(ByRef other As co2d) As co2d
            Dim Out As co2d
            Out.x = Me.x - other.x
            Out.y = Me.y - other.y
            Return Out
        End Function
        ''sum of two 2D points
        Public Function opAdd(ByRef other As co2d) As co2d
            Dim Out As co2d
            Out.x = Me.x + other.x
            Out.y = Me.y + other.y
            Return Out
        End Function
        ''give a 2D point, and divide by 'divisor'
        Public Function opDiv(ByVal divisor As Double) As co2d
            Dim Out As co2d
            Out.x = Me.x / divisor
            Out.y = Me.y / divisor
            Return Out
        End Function
        Function opMul(multiplier As Double) As co2d
            Dim Out As co2d
            Out.x = Me.x * multiplier
            Out.y = Me.y * multiplier
            Return Out
        End Function

        Function VectorLength2D() As Double
            Return Sqrt(x * x + y * y)
        End Function

    End Structure
    <Serializable()>
    Structure co3d ''set of three doubles to represent coords of single vertex in three dimensions
        Public x As Double
        Public y As Double
        Public z As Double
        Public Shared InvalidCoordsPoint3D As co3d = New co3d(Double.NaN, Double.NaN, Double.NaN)

        Public Sub New(x As Double, y As Double, z As Double)
            Me.x = x
            Me.y = y
            Me.z = z
        End Sub

        ''' <summary>
        ''' z is dropped.
        ''' </summary>
        Function as_co2d() As co2d
            Dim oOut As co2d
            oOut.x = x
            oOut.y = y
            Return oOut
        End Function
        '' same as 'new co3d(x,y,z)' but provided as chaining method:
        ''this.setxyz(x,y,z);
        Function setxyz(ByVal _x As Double, ByVal _y As Double, ByVal _z As Double) As co3d
            x = _x
            y = _y
            z = _z
            ' co3d is a structure, so this changes the variable it is called on and returns a copy
            ' of the result.
            Return Me
        End Function
        Public Sub SetAllNaNs()
            x = Double.NaN
            y = Double.NaN
            z = Double.NaN
        End Sub
        Public Sub SetAllZero()
            x = 0
            y = 0
            z = 0
        End Sub
        ''Return true if x and y are valid
        Public Function IsValidXY() As Boolean
            Return Not (Double.IsNaN(x) Or Double.IsNaN(y))
        End Function
        ''Return true if z is valid
        Public Function IsValidZ() As Boolean
            Return Not Double.IsNaN(z)
        End Function

        ''Return true if all three components of the 3D point are correctly set
        Public Function IsValid() As Boolean
            Return Not (Double.IsNaN(x) Or Double.IsNaN(y) Or Double.IsNaN(z))
        End Function

        ''difference between two 3D points
        Public Function opSub(ByRef other As co3d) As co3d
            Dim opOut As co3d
            opOut.x = Me.x - other.x
            opOut.y = Me.y - other.y
            opOut.z = Me.z - other.z
            Return opOut
        End Function
        ''sum of two 3D points
        Public Function opAdd(ByRef other As co3d) As co3d
            Dim opOut As co3d
            opOut.x = Me.x + other.x
            opOut.y = Me.y + other.y
            opOut.z = Me.z + other.z
            Return opOut
        End Function
        ''move a 3D point (multiply by factor)
        Public Function opMul(ByVal factor As Double) As co3d
            Dim opOut As co3d
            opOut.x = Me.x * factor
            opOut.y = Me.y * factor
            opOut.z = Me.z * factor
            Return opOut
        End Function
        ''give a 3D point, and divide by 'divisor'
        Public Function opDiv(ByVal divisor As Double) As co3d
            Dim opOut As co3d
            Dim recDiv As Double
            ' Multiplies by the reciprocal. A divisor of 0 gives infinities or NaN and raises no
            ' exception.
            recDiv = 1 / divisor
            opOut.x = Me.x * recDiv
            opOut.y = Me.y * recDiv
            opOut.z = Me.z * recDiv
            Return opOut
        End Function
        ''2D distance between two co3d
        Public Function Dist2D(ByRef other As co3d) As Double
            Dim dx = Me.x - other.x
            Dim dy = Me.y - other.y
            Return Sqrt(dx * dx + dy * dy)
        End Function
        ''' <summary>
        ''' The squared form skips the square root; compare it against a squared tolerance.
        ''' </summary>
        Public Function Dist2DSquared(ByRef other As co3d) As Double
            Dim dx = Me.x - other.x
            Dim dy = Me.y - other.y
            Return (dx * dx + dy * dy)
        End Function
        ''distance between two co3d
        Public Function Dist3D(ByRef other As co3d) As Double
            Dim dx = Me.x - other.x
            Dim dy = Me.y - other.y
            Dim dz = Me.z - other.z
            Return Sqrt(dx * dx + dy * dy + dz * dz)
        End Function
        Public Function Dist3DSquared(ByRef other As co3d) As Double
            Dim dx = Me.x - other.x
            Dim dy = Me.y - other.y
            Dim dz = Me.z - other.z
            Return dx * dx + dy * dy + dz * dz
        End Function
        Public Function VectorLength3D() As Double
            Return Sqrt(x * x + y * y + z * z)
        End Function
    End Structure
    Structure coRect2d ''set of four doubles to represent coords of rectangle in 2D
        Dim min As co2d
        Dim max As co2d
        Sub SetAllNaNs()
            min.SetAllNaNs()
            max.SetAllNaNs()
        End Sub

        Sub Normalize()
            ' If either corner has a NaN, the whole rectangle becomes NaN.
            If Not min.IsValid() Or Not max.IsValid() Then
                SetAllNaNs()
                Exit Sub
            End If
            Dim minx As co2d
            minx.x = Math.Min(min.x, max.x)
            minx.y = Math.Min(min.y, max.y)
            Dim maxx As co2d
            maxx.x = Math.Max(min.x, max.x)
            maxx.y = Math.Max(min.y, max.y)
            min = minx
            max = maxx
        End Sub
        Function GetSize() As co2d
            Dim s As co2d
            s.x = max.x - min.x
            s.y = max.y - min.y
            Return s
        End Function
        Sub Add(ByRef pt As co2d)
            ' A zero-initialised rectangle is (0,0)-(0,0), not empty. Call SetAllNaNs first or the
            ' origin ends up inside the box.
            If Double.IsNaN(pt.x) Or Double.IsNaN(pt.y) Then Exit Sub
            If Double.IsNaN(min.x) Then
                min = pt
                max = pt
            Else
                ' Else If is enough because min never exceeds max once the first point has set
                ' both.
                If pt.x < min.x Then min.x = pt.x Else If pt.x > max.x Then max.x = pt.x
                If pt.y < min.y Then min.y = pt.y Else If pt.y > max.y Then max.y = pt.y
            End If
        End Sub
    End Structure
    Structure coRect3d ''set of two 3d-points to represent rect in 2d or box in 3d
        Dim min As co3d ''min vertex
        Dim max As co3d ''max vertex

        Sub SetAllNaNs()
            min.SetAllNaNs()
            max.SetAllNaNs()
        End Sub
        ''Normalizza il rettangolo, e cioè inverte gli estremi se necessario in modo che min.x<max.x min.y< max.y ecc 
        Sub Normalize()
            If Not min.IsValid() Or Not max.IsValid() Then
                SetAllNaNs()
                Exit Sub
            End If
            Dim minx As co3d
            minx.x = Math.Min(min.x, max.x)
            minx.y = Math.Min(min.y, max.y)
            minx.z = Math.Min(min.z, max.z)
            Dim maxx As co3d
            maxx.x = Math.Max(min.x, max.x)
            maxx.y = Math.Max(min.y, max.y)
            maxx.z = Math.Max(min.z, max.z)
            min = minx
            max = maxx
        End Sub
        Function GetSize() As co3d
            Dim S As co3d
            ' An invalid box has size 0, so IsEmpty and GetBoxVertices see a zero box.
            If Not (min.IsValid() And max.IsValid()) Then
                S.SetAllZero()
            Else
                S.x = max.x - min.x
                S.y = max.y - min.y
                S.z = max.z - min.z
            End If
            Return S
        End Function
        ''ritorna true se il rettangolo è nullo
        Function IsEmpty() As Boolean
            If Not (min.IsValid() And max.IsValid()) Then Return True   ''non valido
            Dim S As co3d = GetSize()
            ' Only X and Y extent count. Example: a vertical segment from z 0 to z 10 at one XY
            ' point is empty.
            Return Abs(S.x) < 0.00001 And Abs(S.y) < 0.00001 ''parte Z non considerata
        End Function
        '' adds a 3D point to the 3D bounding box. Typically done for all points to get overall 3D bounding box of complete 3D model
        '' be sure that 'min' and 'max' are both invalid at start (initialized to NaN ) so that the first addition works well
        Sub Add(ByRef pt As co3d)
            If pt.IsValidXY = False Then Exit Sub 'if x and y are not valid, return without doing nothing

            ' The first valid point sets both corners, which only works if min starts as NaN
            ' (SetAllNaNs). A point with NaN z still counts in X and Y; only its z is skipped.
            If Double.IsNaN(min.x) Then 'NB:also min.y and min.z are NaN
                ''-----------------------------------------------------
                min = pt
                max = pt
            Else
                ''-----------------------------------------------------
                If pt.x < min.x Then min.x = pt.x Else If pt.x > max.x Then max.x = pt.x
                If pt.y < min.y Then min.y = pt.y Else If pt.y > max.y Then max.y = pt.y
                If Not Double.IsNaN(pt.z) Then ''compute min along z only if z is defined
                    If Double.IsNaN(min.z) Then min.z = pt.z : max.z = pt.z
                    If pt.z < min.z Then min.z = pt.z Else If pt.z > max.z Then max.z = pt.z
                End If
            End If
        End Sub

        Sub Add(x As Double, y As Double, z As Double)
            If Double.IsNaN(x) Or Double.IsNaN(y) Then Exit Sub

            If Double.IsNaN(min.x) Then
                ' setxyz changes the min field in place; max then gets a copy of it.
                min.setxyz(x, y, z)
                max = min
                Exit Sub
            End If

            If x < min.x Then
                min.x = x
            ElseIf x > max.x Then
                max.x = x
            End If

            If y < min.y Then
                min.y = y
            ElseIf y > max.y Then
                max.y = y
            End If

            If Not Double.IsNaN(z) Then
                If Double.IsNaN(min.z) Then min.z = z : max.z = z
                If z < min.z Then
                    min.z = z
                ElseIf z > max.z Then
                    max.z = z
                End If
            End If

        End Sub

        Sub Add(ByRef other As coRect3d)
            ' other must be fully valid, z included, or it is ignored.
            If Not other.min.IsValid() Or Not other.max.IsValid() Then Exit Sub

            If Double.IsNaN(min.x) Then ''init necessary in first call
                If Not Double.IsNaN(other.min.x) Then
                    min = other.min
                    max = other.max
                End If
                Exit Sub
            End If
            If other.min.x < min.x Then min.x = other.min.x
            If other.max.x > max.x Then max.x = other.max.x
            If other.min.y < min.y Then min.y = other.min.y
            If other.max.y > max.y Then max.y = other.max.y
            If other.min.z < min.z Then min.z = other.min.z
            If other.max.z > max.z Then max.z = other.max.z
        End Sub

        ''' <summary>
        ''' Indices 0 to 3 go round the bottom face at min.z, starting at min and then +X, +X+Y, +Y.
        ''' Indices 4 to 7 are the same corners at max.z.
        ''' </summary>
        Function GetBoxVertices() As co3d() ''asse x,y e z
            ReDim GetBoxVertices(7)
            Dim BoxSize = GetSize()

            GetBoxVertices(0).x = min.x
            GetBoxVertices(0).y = min.y
            GetBoxVertices(0).z = min.z

            GetBoxVertices(1).x = min.x + BoxSize.x
            GetBoxVertices(1).y = min.y
            GetBoxVertices(1).z = min.z

            GetBoxVertices(2).x = min.x + BoxSize.x
            GetBoxVertices(2).y = min.y + BoxSize.y
            GetBoxVertices(2).z = min.z

            GetBoxVertices(3).x = min.x
            GetBoxVertices(3).y = min.y + BoxSize.y
            GetBoxVertices(3).z = min.z

            GetBoxVertices(4).x = min.x
            GetBoxVertices(4).y = min.y
            GetBoxVertices(4).z = min.z + BoxSize.z

            GetBoxVertices(5).x = min.x + BoxSize.x
            GetBoxVertices(5).y = min.y
            GetBoxVertices(5).z = min.z + BoxSize.z

            GetBoxVertices(6).x = min.x + BoxSize.x
            GetBoxVertices(6).y = min.y + BoxSize.y
            GetBoxVertices(6).z = min.z + BoxSize.z

            GetBoxVertices(7).x = min.x
            GetBoxVertices(7).y = min.y + BoxSize.y
            GetBoxVertices(7).z = min.z + BoxSize.z
        End Function

        ''converte un Rect3d in un Rect2D estraendo il rettangolo XY
        Function as_coRect2D() As coRect2d
            Dim out As coRect2d
            out.min.x = min.x
            out.min.y = min.y
            out.max.x = max.x
            out.max.y = max.y
            Return out
        End Function

        ''' <summary>
        ''' Only X and Y grow; z is unchanged. An invalid box is left untouched and False is
        ''' returned.
        ''' </summary>
        Function Inflate(Deltax As Double, Deltay As Double) As Boolean
            If Not min.IsValid() Or Not max.IsValid() Then Return False
            min.x -= Deltax
            min.y -= Deltay
            max.x += Deltax
            max.y += Deltay
            Return True
        End Function

    End Structure

    <Serializable()>
    Structure co3g ''coordinate lat,lon,h in gradi. Oppure, lat, lon radianti e Alt metri.
        Dim Lat As Double
        Dim Lon As Double
        Dim Alt As Double
        Sub New(lat As Double, lon As Double, alt As Double)
            Me.Lat = lat
            Me.Lon = lon
            Me.Alt = alt
        End Sub
        ' same as 'new co3g(Lat,Lon,Alt)' but provided as method:
        'this.setllh(lat,lon,alt);
        Sub setllh(lat As Double, lon As Double, alt As Double)
            Me.Lat = lat
            Me.Lon = lon
            Me.Alt = alt
        End Sub
        Sub SetAllNaNs()
            Lat = Double.NaN
            Lon = Double.NaN
            Alt = Double.NaN
        End Sub
        Sub SetAllZero()
            Me.Lat = 0
            Me.Lon = 0
            Me.Alt = 0
        End Sub
        Function IsValidLL() As Boolean
            Return Not (Double.IsNaN(Lat) Or Double.IsNaN(Lon))
        End Function
        Function IsValidAlt() As Boolean
            Return Not (Double.IsNaN(Alt))
        End Function

        Function IsValid() As Boolean
            Return Not (Double.IsNaN(Lat) Or Double.IsNaN(Lon) Or Double.IsNaN(Alt))
        End Function

        Function opSub(ByRef other As co3g) As co3g
            Dim opOut As co3g
            opOut.Lat = Me.Lat - other.Lat
            opOut.Lon = Me.Lon - other.Lon
            opOut.Alt = Me.Alt - other.Alt
            Return opOut
        End Function
        Function opAdd(dLat As Double, dLon As Double, dAlt As Double) As co3g
            Dim opOut As co3g
            opOut.Lat = Me.Lat + dLat
            opOut.Lon = Me.Lon + dLon
            opOut.Alt = Me.Alt + dAlt
            Return opOut
        End Function
        Function opAdd(ByRef other As co3g) As co3g
            Dim opOut As co3g
            opOut.Lat = Me.Lat + other.Lat
            opOut.Lon = Me.Lon + other.Lon
            opOut.Alt = Me.Alt + other.Alt
            Return opOut
        End Function
        Function opMul(ByVal factor As Double) As co3g
            Dim opOut As co3g
            opOut.Lat = Me.Lat * factor
            opOut.Lon = Me.Lon * factor
            opOut.Alt = Me.Alt * factor
            Return opOut
        End Function
        ''give a 3D point, and divide by 'divisor'
        Function opDiv(ByVal divisor As Double) As co3g
            Dim opOut As co3g
            Dim recDiv As Double
            recDiv = 1 / divisor
            opOut.Lat = Me.Lat * recDiv
            opOut.Lon = Me.Lon * recDiv
            opOut.Alt = Me.Alt * recDiv
            Return opOut
        End Function
        Function toDegrees() As Boolean
            ' All three fields must be valid, Alt included, though Alt is never converted.
            ' Example: Lat π/2 becomes 90.
            If Not IsValid() Then Return False
            Lat = Lat * 180 / PI
            Lon = Lon * 180 / PI
            Return True
        End Function
        Function toRadians() As Boolean
            If Not IsValid() Then Return False
            Lat = Lat * PI / 180
            Lon = Lon * PI / 180
            Return True
        End Function
    End Structure

#End Region

    Public Class Layer
#Region "Member and construtors"
        ''' <summary>
        ''' Setters call mOwner.SetModified when there is an owner. Clone copies the fields directly
        ''' and so marks nothing.
        ''' </summary>
        Private mOwner As CubeLayers    '' Layer composition
        Private mNome As String
        Private mColore As Short
        Private mTipo_linea As Short
        Private mVisibile As Boolean
        Private mBloccato As Boolean
        Private mNo_print As Boolean
        Private mSpessore As Int32
        Private mLineTypeScale As Single
        Private mSimbOFF As Boolean
        Private mNomiOFF As Boolean
        Public Sub New(Optional owner As CubeLayers = Nothing)
            mOwner = owner

            ' An empty name is what IsDeleted tests, so a new layer counts as deleted until it is
            ' named.
            mNome = ""
            mBloccato = False
            mColore = 7
            mLineTypeScale = 1
            mNo_print = False
            mSpessore = 1
            mTipo_linea = 0
            mVisibile = True
        End Sub

#End Region

#Region "Properties"
        Public Property Nome As String
            Get
                Return mNome
            End Get
            Set(value As String)
                mNome = value
                If Not IsNothing(mOwner) Then mOwner.SetModified
            End Set
        End Property
        Public Property Colore As Short
            Get
                Return mColore
            End Get
            Set(value As Short)
                mColore = value
                If Not IsNothing(mOwner) Then mOwner.SetModified
            End Set
        End Property
        Public Property Tipo_linea As Short
            Get
                Return mTipo_linea
            End Get
            Set(value As Short)
                mTipo_linea = value
                If Not IsNothing(mOwner) Then mOwner.SetModified
            End Set
        End Property
        Public Property Visibile As Boolean
            Get
                Return mVisibile
            End Get
            Set(value As Boolean)
                mVisibile = value
                If Not IsNothing(mOwner) Then mOwner.SetModified
            End Set
        End Property

        Public Property Bloccato As Boolean
            Get
                Return mBloccato
            End Get
            Set(value As Boolean)
                mBloccato = value
                If Not IsNothing(mOwner) Then mOwner.SetModified
            End Set
        End Property

        Public Property No_print As Boolean
            Get
                Return mNo_print
            End Get
            Set(value As Boolean)
                mNo_print = value
                If Not IsNothing(mOwner) Then mOwner.SetModified
            End Set
        End Property
        Public Property Spessore As Int32
            Get
                Return mSpessore
            End Get
            Set(value As Int32)
                mSpessore = value
                If Not IsNothing(mOwner) Then mOwner.SetModified
            End Set
        End Property

        Public Property LineTypeScale As Single
            Get
                Return mLineTypeScale
            End Get
            Set(value As Single)
                mLineTypeScale = value
                If Not IsNothing(mOwner) Then mOwner.SetModified
            End Set
        End Property
        Public Property SimbOFF As Boolean
            Get
                Return mSimbOFF
            End Get
            Set(value As Boolean)
                mSimbOFF = value
                If Not IsNothing(mOwner) Then mOwner.SetModified
            End Set
        End Property
        Public Property NomiOFF As Boolean
            Get
                Return mNomiOFF
            End Get
            Set(value As Boolean)
                mNomiOFF = value
                If Not IsNothing(mOwner) Then mOwner.SetModified
            End Set
        End Property

#End Region

#Region "Methods"
        Function Clone() As Types.Layer
            ' The clone shares the owner but is not added to it here.
            Dim o As Types.Layer = New Types.Layer(Me.mOwner)
            o.mNome = Me.mNome
            o.mColore = Me.mColore
            o.mTipo_linea = Me.mTipo_linea
            o.mVisibile = Me.mVisibile
            o.mBloccato = Me.mBloccato
            o.mNo_print = Me.mNo_print
            o.mSpessore = Me.mSpessore
            o.mLineTypeScale = Me.mLineTypeScale
            o.mSimbOFF = Me.mSimbOFF
            o.mNomiOFF = Me.mNomiOFF
            Return o
        End Function

        Function IsDeleted() As Boolean
            Return (mNome = "")
        End Function
#End Region
    End Class

    ''' <summary>
    ''' Deleted is 0, the value an unset type field holds; 2 is not used.
    ''' </summary>
    Public Enum EntityTypeEnum
        NullEntType = -1
        Deleted = 0
        Line = 1
        Circle = 3
        Arc = 4
        Point = 5
        IsoLine = 6
        Hatch = 7
        Polyline = 8
        Face3D = 9
        Text = 10
        CrossSection = 11
        Dimension = 12
        MultipleCrossSection = 13
        ZDimension = 14
        Profile = 15
    End Enum

#Region "Classes"

    Public MustInherit Class Disegno         ''abstract 'totally virtual' class cointaining a collection of Vertices, representing any graphical element
        Implements IDisposable
        Protected mOwner As CubeEntDisPianta
        Public mUIDValue As Long
        Protected _tipoEnt As EntityTypeEnum      ''Type of entity (line, circle, ...)
        ''' <summary>
        ''' Slot 0 is not a geometric vertex. GetVertexCount is Count - 1, loops run from 1, and
        ''' TranslateVerticesInRange clamps its start to 1. TextEntity still keeps its text width
        ''' and height in slot 0 (see RettangoloTesto), so slot 0 can carry data.
        ''' </summary>
        Public Vertex() As co3d                   ''vector of vertices (starts from Vertex(1) !!); il programma lo usa come array
        Protected Property mVertices As co3d()
            Get
                Return Vertex
            End Get
            Set(value As co3d())
                Vertex = value
            End Set
        End Property
        Public Colore As Short                    ''color as an integer index table of colors
        Public Layer As Short        ''index of the layer in the document
        Public Stri As String
        Public StriNomi As String
        ''selection flags
        Public Sel As Boolean                    '''' selection flag: true if selected
        Public TipoLin As Short                  '''' lines type: solid, dashed, ..
        Public Flags As Short                    '''' entity flags
        Public Spessore As Short                 '''' stroke weigth
        Public NumBlocco As Short                '''' blocks reference
        Public PhotoED As String                 '''' photografic file or icon

#Region "Costruttore"

        ''' <summary>
        ''' n (a count) and mStep (a spacing) pick the sampling mode. Which one wins when both are
        ''' set depends on the entity.
        ''' </summary>
        Public Class createPointsParams
            Public mStep As Double
            Public n As Int32
            Public points As List(Of co3d)
            Public Sub New()
                points = New List(Of co3d)(16)
            End Sub
        End Class
        Public MustOverride Function IsSpecialVertex(index As Int32) As Boolean
        Public MustOverride Function Clone() As Disegno
        Public MustOverride Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
        Public MustOverride Function Get3DLimits() As coRect3d
        Public MustOverride Sub createPointsfromEntity(ByVal params As createPointsParams)
        Public Sub New(owner As CubeEntDisPianta, Type As EntityTypeEnum, uidValue As Long)   ''type deve essere obbligatoriamente specificato qui!!
            mOwner = owner
            mUIDValue = uidValue
            ' Registration happens before _tipoEnt and mVertices are set. During RegisterCADEntity
            ' the type still reads Deleted (0) and the vertex list is Nothing.
            mOwner.RegisterCADEntity(Me)
            _tipoEnt = Type

            ' This sets capacity only. Count is 0 here, so until SetVertexCount is called
            ' GetVertexCount returns -1 and loops from 1 do nothing.
            mVertices = New co3d() {}  ''inizializza il puntatore vertici, partendo da 2 c'è almeno il primo e l'ultimo vertice

            Colore = 256          ''uso il colore ByLayer (uguale a quanto definito per quel layer)
            Layer = owner.GetDocument.GetActiveLayerIndex    '''' kLayer iniziale
            Stri = ""
            StriNomi = ""
            Sel = False
            TipoLin = 0
            Flags = 0
            Spessore = 0
            NumBlocco = 0
            PhotoED = ""
        End Sub ''New dipendent entity
#End Region

#Region "Properties"
        ReadOnly Property Owner As CubeEntDisPianta
            Get
                Return mOwner
            End Get
        End Property

        Property EntityType As EntityTypeEnum
            Get
                Return _tipoEnt
            End Get
            Set(value As EntityTypeEnum)
                _tipoEnt = value
            End Set
        End Property

        Function GetUIDValue() As Long
            Return mUIDValue
        End Function

        Friend Function SetUIDValue(uidValue As Long) As Long
            Dim oldValue = mUIDValue
            mUIDValue = uidValue
            Return oldValue
        End Function

        Function ResetUIDValue() As Long
            Dim oldValue = mUIDValue
            mUIDValue = -1
            Return oldValue
        End Function

        Public Property Tipo As EntityTypeEnum    ''DEPRECATED (da levare)
            Get
                Return _tipoEnt
            End Get
            Set(value As EntityTypeEnum)
                _tipoEnt = value
            End Set
        End Property

        ''' <summary>
        ''' Same as GetVertexCount: it excludes slot 0. For a hatch, once set, it stays the count
        ''' of the outline, whose vertices come first; the fill's vertices follow them.
        ''' </summary>
        Public Property Num As Int32   ''DEPRECATED: da levare
            Get
                If _tipoEnt = EntityTypeEnum.Hatch AndAlso mNum >= 0 Then Return mNum
                Return mVertices.Count - 1
            End Get
            Set(value As Int32)
                mNum = value
                SetVertexCount(value, True)
            End Set
        End Property
        Private mNum As Int32 = -1   ''ultimo Num impostato: per la campitura i vertici del contorno

        ''' <summary>
        ''' Nome usato dal programma per Flags.
        ''' </summary>
        Public Property Flag As Short
            Get
                Return Flags
            End Get
            Set(value As Short)
                Flags = value
            End Set
        End Property

        Function GetVertexCount() As Int32
            Return mVertices.Count - 1
        End Function

        Property VertexCount As Int32
            Get
                Return GetVertexCount()
            End Get
            Set(value As Int32)
                SetVertexCount(value, True)
            End Set
        End Property

        ''' <summary>
        ''' index is the raw list index; 0 is the extra slot and vertices start at 1.
        ''' </summary>
        Default Property VertexCoords(index As Int32) As co3d  ''--> usage: varVertexCoord=disegno.VertexCoords(i) ; disegno.VertexCoords(i)=var3D
            Get
                Return mVertices(index)
            End Get
            Set(value As co3d)
                mVertices(index) = value
            End Set
        End Property

#End Region

#Region "Others methods"
        Sub SetVertexCoords(index As Int32, ByRef v As co3d)
            mVertices(index) = v
        End Sub
        Sub SetVertexCoords(index As Int32, x As Double, y As Double, z As Double)
            Dim coord As co3d
            coord.setxyz(x, y, z)
            mVertices(index) = coord
        End Sub

        Function GetVertexCoords(index As Int32) As co3d
            Return mVertices(index)
        End Function

        Function GetVertexX(index As Int32) As Double
            Return mVertices(index).x
        End Function

        Function GetVertexY(index As Int32) As Double
            Return mVertices(index).y
        End Function

        Function GetVertexZ(index As Int32) As Double
            Return mVertices(index).z
        End Function

        Sub SetVertexX(index As Int32, x As Double)
            Dim coord = mVertices(index)
            coord.x = x
            mVertices(index) = coord
        End Sub

        Sub SetVertexY(index As Int32, y As Double)
            Dim coord = mVertices(index)
            coord.y = y
            mVertices(index) = coord
        End Sub

        Sub SetVertexZ(index As Int32, z As Double)
            Dim coord = mVertices(index)
            coord.z = z
            mVertices(index) = coord
        End Sub

        Function IsDeleted() As Boolean
            Return EntityType = EntityTypeEnum.Deleted
        End Function

#End Region

#Region "Methods"

        ''' <summary>
        ''' count excludes slot 0. With keepExisting False the whole list, slot 0 included, is
        ''' rebuilt as zero vertices, but only when the size changes. If count + 1 equals the
        ''' current Count, nothing is touched and old coordinates stay. Example: SetVertexCount(3)
        ''' on a new entity gives Count 4, with vertices 1 to 3 at (0,0,0).
        ''' </summary>
        Sub SetVertexCount(count As Int32, Optional keepExisting As Boolean = True)  ''by default keep existing vertices
            count += 1 ''To add for internal coding from index=1
            Dim oldCount = mVertices.Count
            If count <> oldCount Then
                If keepExisting = False Then
                    mVertices = New co3d(count - 1) {}
                    Dim c3000 As co3d : c3000.SetAllZero()
                    For i = 1 To count
                        mVertices(i - 1) = c3000
                    Next
                ElseIf count < oldCount Then
                    ' This drops vertices from the end; lower indices keep their values.
                    ReDim Preserve Vertex(count - 1)
                Else
                    Dim c3000 As co3d : c3000.SetAllZero()
                    ReDim Preserve Vertex(count - 1)
                    For i = 1 To count - oldCount
                        mVertices(oldCount + i - 1) = c3000
                    Next
                End If
            End If
        End Sub


        ''Shift the values in mVertices array.
        ''   sourceIndex=index of the the first vertex to be shifted.
        ''   destinationIndex=index that 'sourceIndex' must assume.
        ''   length = number of vertices to shift.
        Sub ShiftVertices(sourceIndex As Int32, destinationIndex As Int32, length As Int32)
            ' The copy direction is chosen so overlapping ranges are read before they are
            ' overwritten. Example: source 2, destination 3, length 3 copies 4→5, 3→4, 2→3;
            ' copying forward would spread old vertex 2 into every slot. Indices are raw list
            ' indices and both ranges must lie inside the list.
            If destinationIndex <= sourceIndex Then
                For i = 0 To length - 1
                    mVertices(destinationIndex + i) = mVertices(sourceIndex + i)
                Next
            Else
                For i = length - 1 To 0 Step -1
                    mVertices(destinationIndex + i) = mVertices(sourceIndex + i)
                Next
            End If
        End Sub

        ''' <summary>
        ''' sourceIndex is a raw list index, with 0 the extra slot. destinationArray must already
        ''' hold destinationIndex + length elements.
        ''' </summary>
        Sub CopyVerticesTo(sourceIndex As Int32, ByRef destinationArray() As co3d, destinationIndex As Int32, length As Int32)
            For i = 0 To length - 1
                destinationArray(destinationIndex + i) = mVertices(sourceIndex + i)
            Next
        End Sub
        ''' <summary>
        ''' Writing starts at list index 0, so sourceArray(0) lands in slot 0 and sourceArray(i) in
        ''' vertex i. The list is not grown here and must already have at least length entries.
        ''' </summary>
        Sub CopyVerticesFrom(ByRef sourceArray() As co3d, length As Int32)
            For i = 0 To length - 1
                mVertices(i) = sourceArray(i)
            Next
        End Sub

        Sub TranslateVertex(index As Int32, dx As Double, dy As Double, dz As Double)
            ' co3d is a structure, so mVertices(index) hands back a copy. The changed copy has to
            ' be stored back or the list keeps the old value. SetVertexX, SetVertexY, SetVertexZ
            ' and TranslateVerticesInRange use the same read-modify-write.
            Dim coord = mVertices(index)
            coord.x += dx
            coord.y += dy
            coord.z += dz
            mVertices(index) = coord
        End Sub


        ''Translate the vertices in range, adding dx, dy and dz to every vertices.
        Protected Sub TranslateVerticesInRange(startIndex As Int32, endIndex As Int32, dx As Double, dy As Double, dz As Double)
            ' Bounds are clamped to 1..GetVertexCount, so slot 0 is never moved and an empty
            ' entity is left untouched.
            If startIndex < 1 Then startIndex = 1
            If (endIndex > GetVertexCount) Then endIndex = GetVertexCount()
            For i = startIndex To endIndex
                Dim coord As co3d = mVertices(i)
                coord.x += dx
                coord.y += dy
                coord.z += dz
                mVertices(i) = coord
            Next
        End Sub

        ''' <summary>
        ''' Plan (2D) length; z is ignored. 1 + i Mod n is the next vertex with wrap-around: for n =
        ''' 4, i = 4 gives 1. Open uses n - 1 segments and closed adds the last-to-first one.
        ''' Example: square (0,0),(10,0),(10,10),(0,10) gives 30 open and 40 closed. Fewer than two
        ''' vertices gives 0.
        ''' </summary>
        Function LunghezzaSpezzata(Optional closed As Boolean = False) As Double
            LunghezzaSpezzata = 0
            Dim n = GetVertexCount()
            If n <= 1 Then Exit Function  ''errore, almeno 2 punti
            Dim numLen = n : If closed = False Then numLen -= 1
            Dim dx, dy As Double
            For i = 1 To numLen
                dx = mVertices(1 + (i) Mod n).x - mVertices(i).x
                dy = mVertices(1 + (i) Mod n).y - mVertices(i).y
                LunghezzaSpezzata += Sqrt((dx) ^ 2 + (dy) ^ 2)
            Next
        End Function

        '' Funzione che calcola l'area di un poligono
        Function AreaPoligono(Optional ByRef Perimetro As Double = 0, Optional ByRef BaricX As Double = 0, Optional ByRef BaricY As Double = 0) As Double
            'Perimetro contiene il perimetro
            'BaricX=baricentroX,BaricY= baricentroY
            '''mVertices vettore che contine le dimensioni di tutti i vertici
            Dim n = GetVertexCount()
            Dim i, j As Int32
            Dim OutArea As Double = 0
            Perimetro = 0
            ' With fewer than two vertices the result is 0, and BaricX, BaricY keep whatever the
            ' caller passed in.
            If n <= 1 Then Exit Function

            BaricX = 0
            BaricY = 0
            Dim dx, dy As Double

            ' Each edge adds a trapezoid, (x_j - x_i)(y_j + y_i)/2. The signed sum is the shoelace
            ' area; its sign depends on winding, which Abs discards. The polygon is always treated
            ' as closed, so the perimeter includes the last-to-first edge. Example: the square
            ' above gives area 100 and perimeter 40.
            For i = 1 To n
                j = i + 1
                If i = n Then j = 1
                dx = mVertices(j).x - mVertices(i).x
                dy = mVertices(j).y + mVertices(i).y
                OutArea = OutArea + dx * dy / 2
                dy = mVertices(j).y - mVertices(i).y
                Perimetro = Perimetro + Sqrt(dx ^ 2 + dy ^ 2)
                BaricX = BaricX + mVertices(i).x
                BaricY = BaricY + mVertices(i).y
            Next i
            ' BaricX, BaricY are the mean of the vertices, not the area centroid. They agree for
            ' the square example at (5,5), but not for every shape.
            BaricX = BaricX / n
            BaricY = BaricY / n
            Return Abs(OutArea)
        End Function

        ''Calcola l'area di una faccia 3D
        Sub AreaFaccia3D(ByRef AreaProiez As Double, ByRef AreaReal As Double)

            ''Variabili interne locali
            Dim i As Int32
            Dim j As Int32
            Dim n As Int32

            AreaProiez = 0
            i = 1
            ' Only vertices 1 to 3 are read; j = 4 wraps back to 1 to close the triangle.
            n = 3 ''Il numerod di vertici della faccia 3D è 3 per convensione
            Do
                j = i + 1
                If j = 4 Then j = 1
                ' This is the projected area on the XY plane, by the same trapezoid rule as
                ' AreaPoligono.
                AreaProiez += (mVertices(j).y + mVertices(i).y) * (mVertices(j).x - mVertices(i).x) / 2
                i += 1
            Loop Until i > n

            AreaProiez = Abs(AreaProiez)

            Dim d12, d23, d31 As Double

            d12 = Sqrt((mVertices(2).x - mVertices(1).x) ^ 2 +
                    (mVertices(2).y - mVertices(1).y) ^ 2 +
                       (mVertices(2).z - mVertices(1).z) ^ 2)

            d23 = Sqrt((mVertices(3).x - mVertices(2).x) ^ 2 +
                    (mVertices(3).y - mVertices(2).y) ^ 2 +
                       (mVertices(3).z - mVertices(2).z) ^ 2)

            d31 = Sqrt((mVertices(1).x - mVertices(3).x) ^ 2 +
                    (mVertices(1).y - mVertices(3).y) ^ 2 +
                       (mVertices(1).z - mVertices(3).z) ^ 2)

            ' Heron's formula with the three 3D side lengths. Example: sides 3, 4, 5 give
            ' sqrt(12*6*4*2)/4 = 6.
            AreaReal = Sqrt((d12 + d23 + d31) * (-d12 + d23 + d31) * (d12 - d23 + d31) * (d12 + d23 - d31)) / 4

        End Sub

#End Region

#Region "Cloning and Coping functions"

        ''completely derives value of other from this through copyTo.
        Sub CopyTo(other As Disegno, Optional Vcopy As Boolean = True)
            Dim i As Int32
            Dim n = GetVertexCount()

            ' Colour, layer, line style, texts, flags and vertices are copied. The EntityType,
            ' UID, selection flag and owner of other are left as they were.
            other.Colore = Colore
            other.Layer = Layer
            If Vcopy Then
                other.SetVertexCount(n, False)
            Else
                other.SetVertexCount(0, False)
            End If
            other.TipoLin = TipoLin
            other.Spessore = Spessore
            other.NumBlocco = NumBlocco
            other.Stri = Stri
            other.StriNomi = StriNomi
            other.Flags = Flags

            ' The list is emptied again after SetVertexCount and refilled from index 0, so slot 0
            ' is copied too. With Vcopy False, other ends with an empty list and its
            ' GetVertexCount returns -1.
            other.mVertices = New co3d(If(Vcopy, n, -1)) {}
            If Vcopy Then
                For i = 0 To n
                    other.mVertices(i) = mVertices(i)
                Next
                other.mNum = mNum
            End If
            other.PhotoED = PhotoED
        End Sub

        Function CloneEx(NewEntType As EntityTypeEnum) As Disegno
            Dim clone As Disegno = Owner.AddNewEntityOfType_AutoUID(NewEntType)
            CopyTo(clone)
            Return clone
        End Function

        Function CloneExNoAddToEntityList(NewEntType As EntityTypeEnum) As Disegno
            Dim clone As Disegno = CubeEntDisPianta.AllocNewEntity(Owner, NewEntType, -1)
            ' CopyTo leaves the type alone, so it is set here from NewEntType.
            clone.EntityType = NewEntType
            CopyTo(clone)
            Return clone
        End Function
        '''' Ritorna i limiti 3D dell'entità in modo generico
        '''' Questi limiti vengono considerati da quelle entità dove non ci sono vertici che non hanno ragione 
        '''' di partecipare alla bounding
        Protected Overridable Function GenericGet3DLimits() As coRect3d
            Dim Limits As coRect3d
            ' Starting from NaN lets the first Add take the first valid point as both corners. An
            ' entity with no vertices returns an all-NaN box.
            Limits.SetAllNaNs()
            Dim nv = GetVertexCount()

            For i = 1 To nv
                Limits.Add(mVertices(i))
            Next
            Return Limits
        End Function

        ''' <summary>
        ''' The range is clamped to 1..GetVertexCount, as in TranslateVerticesInRange.
        ''' </summary>
        Protected Function GenericGet3DLimitsInRange(startIndex As Int32, endIndex As Int32) As coRect3d
            Dim nv = GetVertexCount()
            If startIndex < 1 Then startIndex = 1
            If endIndex > nv Then endIndex = nv
            Dim Limits As coRect3d
            Limits.SetAllNaNs()
            For i = startIndex To endIndex
                Limits.Add(mVertices(i))
            Next
            Return Limits
        End Function

#End Region


#Region "IDisposable Support"
        Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    mOwner.UnregisterCADEntity(Me)  ''deregister UIDValue to avoid dangling references
                End If
            End If
            ' UnregisterCADEntity runs only once and only through Dispose(). The flag is set
            ' either way, so later calls do nothing.
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub

#End Region

    End Class  ''Disegno /------------------------------------------------------------------------------------------------------------

    Public Class PolylineEntity
        Inherits Disegno

        Public Sub New(owner As CubeEntDisPianta, uidValue As Int64)
            MyBase.New(owner, EntityTypeEnum.Polyline, uidValue)
        End Sub

        Public Overrides Function Clone() As Disegno
            ' The clone is made with UID -1; CopyTo then fills in everything except type and UID.
            Dim newClone As PolylineEntity = CubeEntDisPianta.AllocNewEntity(mOwner, _tipoEnt, -1) ''call protected Public(parent As CubeEntDisPianta, type As EntityTypeEnum, uidValue As Int64) --> auto select uidValue to avoid duplicate!
            CopyTo(newClone) ''copy all properties from self into clone
            Return newClone  ''return the new cloned instance
        End Function

        Public Overrides Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
            TranslateVerticesInRange(1, GetVertexCount, dx, dy, dz)
        End Sub

        Public Overrides Function Get3DLimits() As coRect3d
            Return GenericGet3DLimitsInRange(1, GetVertexCount)
        End Function

        ''' <summary>
        ''' Samples the polyline in plan. params.n takes precedence, with spacing = total length
        ''' (closing segment included when closed) / n; otherwise params.mStep is the spacing. With
        ''' both 0 the list is left empty.
        ''' Direction uses the 2D distance, and z is interpolated along it.
        ''' </summary>
        Public Overrides Sub createPointsfromEntity(ByVal params As Disegno.createPointsParams)
            params.points.Clear() 'Svuota il vettore

            Dim lTot = LunghezzaSpezzata(IsClosed())
            Dim n = GetVertexCount()
            If n <= 1 Then Exit Sub   'Richiede almeno 2 punti 


            Dim numLen = n
            If IsClosed() = False Then numLen -= 1      ''non considera il segmento di chiusura

            ' l is the offset into the current segment and carries the leftover to the next one,
            ' so spacing stays even across vertices. Example: step 4 over segments of 10 and 6
            ' gives points at 0, 4, 8 on the first and 2, 6 on the second, i.e. 0, 4, 8, 12, 16
            ' along the path.
            Dim l As Double = 0
            For i = 1 To numLen
                Dim a = mVertices(i)
                Dim b = mVertices(1 + (i) Mod n)  '''' i successivi non sono altro che la combinazione dei precedenti
                Dim c As co3d   ''punto di appoggio da aggiungere
                Dim dist = a.Dist2D(b)  ''distanza punto-punto in 2D
                ' Zero-length segments are skipped, which also keeps dist = 0 out of the divisions
                ' below.
                If dist = 0 Then Continue For  'Evita elaborazioni su segmenti di lunghezza nulla

                If params.n <> 0 Then
                    Dim step0 As Double = lTot / params.n
                    Dim dx As Double = (b.x - a.x) / dist
                    Dim dy As Double = (b.y - a.y) / dist
                    Dim dz As Double = (b.z - a.z) / dist

                    ' And binds tighter than Or, so the point within 0.001 of the segment end is
                    ' added only for an open polyline. On a closed one that point would be the
                    ' first vertex again.
                    While l < dist Or Abs(l - dist) < 0.001 And IsClosed() = False
                        c.x = a.x + dx * l
                        c.y = a.y + dy * l
                        c.z = a.z + dz * l
                        params.points.Add(c)
                        l += step0
                    End While
                    l -= dist
                    If l < 0 Then l = 0
                ElseIf params.mStep <> 0 Then
                    Dim dx As Double = (b.x - a.x) / dist
                    Dim dy As Double = (b.y - a.y) / dist
                    Dim dz As Double = (b.z - a.z) / dist

                    While l < dist Or Abs(l - dist) < 0.001 And IsClosed() = False
                        c.x = a.x + dx * l
                        c.y = a.y + dy * l
                        c.z = a.z + dz * l
                        params.points.Add(c)
                        l += params.mStep
                    End While
                    l -= dist
                    If l < 0 Then l = 0
                End If

            Next
        End Sub

        Public Overrides Function IsSpecialVertex(index As Int32) As Boolean
            Return False
        End Function

        ''ritorna true se i due vertici inizio e fine sono coincidenti
        Function FirstAndLastVerticesAreEqual(Optional maxErr3D As Double = 0.001) As Boolean
            Dim n = GetVertexCount()
            ' Two or fewer vertices always give False.
            If n <= 2 Then Return False ''non sono in grado di determinare se aperta/chiusa, c'è il dubbio che sia un solo punto ripetuto due volte
            Dim a = mVertices(1)
            Dim b = mVertices(n)
            Return (a.Dist3D(b) <= maxErr3D)
        End Function

        ''ritorna true se la polylinea è chiusa
        Function IsClosed() As Boolean
            ' Closed state is bit 0 of Flags; the other bits are kept.
            Return (Flags And 1) = 1
        End Function

        ''la chiude/apre. Bisogna ricordarsi di aggiungere o togliere il secondo vertice a seconda dei casi!
        Sub SetClosed(closed As Boolean)
            ' Only the flag changes; no vertex is added or removed here.
            If closed Then
                Flags = Flags Or 1
            Else
                Flags = Flags And Not 1
            End If
        End Sub
    End Class  ''---------------polyline

    Public Class HatchLine
        Public x1 As Double
        Public y1 As Double
        Public x2 As Double
        Public y2 As Double
    End Class

    Public Class HatchData
        ''' <summary>
        ''' space is the allocated length of lines and _used the count of filled entries. Slots from
        ''' _used to space - 1 are Nothing.
        ''' </summary>
        Public space As Int32     '''' spazio già preparato
        Private _used As Int32    '''' spazio effettivamente usato
        Private lines() As HatchLine
        Public z As Double

        ReadOnly Property used As Int32
            Get
                Return _used
            End Get
        End Property

        Sub clear()
            resize(0, 0, True)
        End Sub

        Sub resize(space As Int32, used As Int32, Optional forced As Boolean = False)
            ' Capacity is never set below the used count. ReDim with space 0 gives an empty array.
            If (space < used) Then space = used
            If forced = True Or Me.space <> space Or Me._used <> used Then
                Me.space = space : Me._used = used
                ReDim Preserve lines(space - 1)
            End If
        End Sub

        Sub makeSpace(nToAdd As Int32)
            resize(Me.space + nToAdd, _used, False)
        End Sub

        Sub addLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double)
            ' The array grows in chunks of 128, so repeated adds do not resize it every time.
            If (_used = space) Then makeSpace(128)
            Dim l As HatchLine = New HatchLine()
            l.x1 = x1 : l.y1 = y1 : l.x2 = x2 : l.y2 = y2
            lines(_used) = l
            _used += 1
        End Sub

        ''' <summary>
        ''' index is not checked against used; an index from used to space - 1 returns Nothing.
        ''' </summary>
        Function getLine(index As Int32) As HatchLine
            Return lines(index)
        End Function

        ''removes extra space, if any
        Sub compact()
            If (space > _used) Then
                resize(_used, _used, False)
            End If
        End Sub
    End Class

    Public Class HatchEntity
        Inherits Disegno
        ''' <summary>
        ''' CopyTo does not touch hatchData, so a clone starts with a new, empty HatchData.
        ''' </summary>
        Public hatchData As HatchData = New HatchData() ''hatch data (vector of lines) during the computation
        Public Sub New(owner As CubeEntDisPianta, uidValue As Int64)
            MyBase.New(owner, EntityTypeEnum.Hatch, uidValue)
            hatchData.clear()
        End Sub
        Public Overrides Function Clone() As Disegno
            Dim newClone As HatchEntity = CubeEntDisPianta.AllocNewEntity(mOwner, _tipoEnt, -1) ''call protected Public(parent As CubeEntDisPianta, type As EntityTypeEnum, uidValue As Int64) --> auto select uidValue to avoid duplicate!
            CopyTo(newClone) ''copy all properties from self into clone
            Return newClone  ''return the new cloned instance
        End Function

        Public Overrides Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
            TranslateVerticesInRange(1, GetVertexCount, dx, dy, dz)
        End Sub
        Public Overrides Function Get3DLimits() As coRect3d
            Return GenericGet3DLimitsInRange(1, GetVertexCount)
        End Function

        ''' <summary>
        ''' Empty body: params.points is not cleared and keeps whatever the caller left in it.
        ''' </summary>
        Public Overrides Sub createPointsfromEntity(ByVal params As Disegno.createPointsParams)
        End Sub
        Public Overrides Function IsSpecialVertex(index As Int32) As Boolean
            Return False
        End Function
    End Class

    Public Class IsoLineEntity
        Inherits Disegno

        Public Sub New(owner As CubeEntDisPianta, uidValue As Int64)
            MyBase.New(owner, EntityTypeEnum.IsoLine, uidValue)
        End Sub

        Public Overrides Function Clone() As Disegno
            Dim newClone As IsoLineEntity = CubeEntDisPianta.AllocNewEntity(mOwner, _tipoEnt, -1) ''call protected Public(parent As CubeEntDisPianta, type As EntityTypeEnum, uidValue As Int64) --> auto select uidValue to avoid duplicate!
            CopyTo(newClone) ''copy all properties from self into clone
            Return newClone  ''return the new cloned instance
        End Function

        Public Overrides Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
            TranslateVerticesInRange(1, GetVertexCount, dx, dy, dz)
        End Sub
        Public Overrides Function Get3DLimits() As coRect3d
            Return GenericGet3DLimitsInRange(1, GetVertexCount)
        End Function
        Public Overrides Sub createPointsfromEntity(params As Disegno.createPointsParams)
        End Sub
        Public Overrides Function IsSpecialVertex(index As Int32) As Boolean
            Return False
        End Function

        ''ritorna true se i due vertici inizio e fine sono coincidenti
        Function FirstAndLastVerticesAreEqual(Optional maxErr3D As Double = 0.001) As Boolean
            Dim n = GetVertexCount
            If n <= 2 Then Return False ''non sono in grado di determinare se aperta/chiusa, c'è il dubbio che sia un solo punto ripetuto due volte
            Dim a = mVertices(1)
            Dim b = mVertices(n)
            Return (a.Dist3D(b) <= maxErr3D)
        End Function

        ''ritorna true se la polylinea è chiusa
        Function IsClosed() As Boolean
            Return (Flags And 1) = 1
        End Function

        ''la chiude/apre. Bisogna ricordarsi di aggiungere o togliere il secondo vertice a seconda dei casi!
        Sub SetClosed(closed As Boolean)
            If closed Then
                Flags = Flags Or 1
            Else
                Flags = Flags And Not 1
            End If
        End Sub

    End Class

#Region "Class line"
    Public Class LineEntity
        Inherits Disegno

        Public Sub New(owner As CubeEntDisPianta, uidValue As Int64)
            MyBase.New(owner, EntityTypeEnum.Line, uidValue)
        End Sub

        Public Overrides Function Clone() As Disegno
            Dim newClone As LineEntity = CubeEntDisPianta.AllocNewEntity(mOwner, _tipoEnt, -1) ''call protected Public(parent As CubeEntDisPianta, type As EntityTypeEnum, uidValue As Int64) --> auto select uidValue to avoid duplicate!
            CopyTo(newClone) ''copy all properties from self into clone
            Return newClone  ''return the new cloned instance
        End Function

        Public Overrides Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
            TranslateVerticesInRange(1, GetVertexCount, dx, dy, dz)
        End Sub
        Public Overrides Function Get3DLimits() As coRect3d
            Return GenericGet3DLimits()
        End Function

        ''' <summary>
        ''' Only vertices 1 and 2 are used. mStep and n are independent: if both are non-zero, both
        ''' point sets are appended to the same list.
        ''' </summary>
        Public Overrides Sub createPointsfromEntity(params As Disegno.createPointsParams)
            Dim pt0 = mVertices(1)
            Dim pt1 = mVertices(2)
            params.points.Clear() 'Svuota il vettore

            If params.mStep <> 0 Then
                Dim dist = pt0.Dist3D(pt1) 'Distanza tra vertice successivo e corrente
                ' Points fall at multiples of mStep from vertex 1, measured in 3D. The end vertex
                ' is included only when dist is an exact multiple. Example: dist 10, step 3 gives
                ' points at 0, 3, 6, 9.
                Dim nt = Floor(dist / params.mStep)     'Numero di iterazioni
                Dim dx = (pt1.x - pt0.x) / dist 'variazione di X al passaggio successivo
                Dim dy = (pt1.y - pt0.y) / dist 'variazione di Y al passaggio successivo
                Dim dz = (pt1.z - pt0.z) / dist 'variazione di Z al passaggio successivo
                For i = 0 To nt

                    Dim x = pt0.x + dx * i * params.mStep
                    Dim Y = pt0.y + dy * i * params.mStep
                    Dim z = pt0.z + dz * i * params.mStep
                    Dim pt As co3d
                    pt.x = x
                    pt.y = Y
                    pt.z = z
                    params.points.Add(pt)
                Next
            End If

            If params.n <> 0 Then
                Dim dx = (pt1.x - pt0.x) / params.n
                Dim dy = (pt1.y - pt0.y) / params.n
                Dim dz = (pt1.z - pt0.z) / params.n
                ' This makes n + 1 points with both ends included. Example: n = 4 gives points at
                ' 0, 1/4, 1/2, 3/4 and all of the way.
                For i = 0 To params.n
                    Dim x = pt0.x + dx * i
                    Dim Y = pt0.y + dy * i
                    Dim z = pt0.z + dz * i
                    Dim pt As co3d
                    pt.x = x
                    pt.y = Y
                    pt.z = z
                    params.points.Add(pt)
                Next
            End If

        End Sub

        Public Overrides Function IsSpecialVertex(index As Int32) As Boolean
            Return False
        End Function
    End Class  ''/-------------------------------------------------------------------------------------------

#End Region

#Region "Class Circle"

    Public Class CircleEntity
        Inherits Disegno

        Public Sub New(owner As CubeEntDisPianta, uidValue As Int64)
            MyBase.New(owner, EntityTypeEnum.Circle, uidValue)
        End Sub

        Public Overrides Function Clone() As Disegno
            Dim newClone As CircleEntity = CubeEntDisPianta.AllocNewEntity(mOwner, _tipoEnt, -1) ''call protected Public(parent As CubeEntDisPianta, type As EntityTypeEnum, uidValue As Int64) --> auto select uidValue to avoid duplicate!
            CopyTo(newClone) ''copy all properties from self into clone
            Return newClone  ''return the new cloned instance
        End Function

        Public Overrides Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
            ' Only the centre moves; vertex 2 holds the radius in x, not a position.
            TranslateVerticesInRange(1, 1, dx, dy, dz)
        End Sub
        Public Overrides Function Get3DLimits() As coRect3d
            ' XY box of the whole circle, flat at the centre's z.
            Dim rctx As coRect3d
            rctx.SetAllNaNs()
            Dim Centro = mVertices(1)
            Dim r = mVertices(2).x
            rctx.Add(Centro.x - r, Centro.y - r, Centro.z)
            rctx.Add(Centro.x + r, Centro.y + r, Centro.z)
            Return rctx
        End Function

        Public Overrides Sub createPointsfromEntity(params As Disegno.createPointsParams)

            params.points.Clear()
            Dim Centro = mVertices(1)
            Dim raggio = mVertices(2).x
            If params.mStep <> 0 Then
                ' Tot + 1 points at arc-length spacing mStep; the angle step is mStep / radius.
                ' Example: radius 10, step 5 gives Tot 12 and angles 0 to 6 rad in steps of 0.5,
                ' short of a full turn (6.28).
                Dim Tot = Floor((2 * PI * raggio) / params.mStep)
                Dim sStep As Double = params.mStep / raggio
                For idx As Double = 0 To Tot
                    Dim ang = idx * sStep
                    Dim pt As co3d
                    pt = Nothing
                    pt.x = Centro.x + raggio * Cos(ang)
                    pt.y = Centro.y + raggio * Sin(ang)
                    pt.z = Centro.z
                    params.points.Add(pt)
                Next
            End If

            If params.n <> 0 Then
                ' n points with no repeat of the start: angles 0, 2π/n, ... up to 2π(n-1)/n,
                ' counter-clockwise from +X.
                Dim sTemp As Double = 2 * PI / params.n
                For i = 0 To params.n - 1
                    Dim ang = i * sTemp
                    Dim pt As co3d
                    pt = Nothing
                    pt.x = Centro.x + raggio * Cos(ang)
                    pt.y = Centro.y + raggio * Sin(ang)
                    pt.z = Centro.z
                    params.points.Add(pt)
                Next
            End If
        End Sub

        Public Overrides Function IsSpecialVertex(index As Int32) As Boolean
            Return index > 1 ''vertex 1 is center
        End Function
    End Class
#End Region

#Region "Class Arc"
    Public Class ArcEntity
        Inherits Disegno

        Public Sub New(owner As CubeEntDisPianta, uidValue As Int64)
            MyBase.New(owner, EntityTypeEnum.Arc, uidValue)
        End Sub

        Public Overrides Function Clone() As Disegno
            Dim newClone As ArcEntity = CubeEntDisPianta.AllocNewEntity(mOwner, _tipoEnt, -1) ''call protected Public(parent As CubeEntDisPianta, type As EntityTypeEnum, uidValue As Int64) --> auto select uidValue to avoid duplicate!
            CopyTo(newClone) ''copy all properties from self into clone
            Return newClone  ''return the new cloned instance
        End Function

        Public Overrides Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
            TranslateVerticesInRange(1, 1, dx, dy, dz)
        End Sub
        Public Overrides Function Get3DLimits() As coRect3d
            Dim Box As coRect3d
            Box.SetAllNaNs()
            Dim StIniz = mVertices(1)
            Dim Raggio = mVertices(2).x '''' raggio
            Dim AngIn = mVertices(2).y  '''' angolo iniziale
            ' Vertex 1 is the centre. Vertex 2 packs the radius (x), start angle (y) and swept
            ' angle (z).
            Dim AngSpaz = mVertices(2).z '''' angolo sotteso 
            ''punto iniziale dell'arco
            Dim PosIniz As co3d
            ' Sin(a + π/2) = cos a and Cos(a + π/2) = -sin a, so this is (cx + r cos a, cy - r sin
            ' a), the same convention createPointsfromEntity uses. Example: a = 0 puts the start
            ' at (cx + r, cy).
            PosIniz.x = StIniz.x + Raggio * Math.Sin(AngIn + PI / 2)
            PosIniz.y = StIniz.y + Raggio * Math.Cos(AngIn + PI / 2)
            PosIniz.z = StIniz.z

            ''punto finale dell'arco
            Dim PosFin As co3d
            PosFin.x = StIniz.x + Raggio * Math.Sin(AngIn + AngSpaz + PI / 2)
            PosFin.y = StIniz.y + Raggio * Math.Cos(AngIn + AngSpaz + PI / 2)
            PosFin.z = StIniz.z

            Box.Add(PosIniz)
            Box.Add(PosFin)
            Dim AngLo = Math.Min(AngIn, AngIn + AngSpaz)
            Dim AngHi = Math.Max(AngIn, AngIn + AngSpaz)
            For k = Math.Ceiling(AngLo / (PI / 2)) To Math.Floor(AngHi / (PI / 2))
                Dim PosAsse As co3d
                PosAsse.x = StIniz.x + Raggio * Math.Cos(k * PI / 2)
                PosAsse.y = StIniz.y - Raggio * Math.Sin(k * PI / 2)
                PosAsse.z = StIniz.z
                Box.Add(PosAsse)
            Next
            Return Box
        End Function

        Public Overrides Sub createPointsfromEntity(ByVal params As Disegno.createPointsParams)
            Dim pToe As Types.co3d
            params.points.Clear()

            Dim Centro = mVertices(1)
            Dim raggio = mVertices(2).x
            Dim AngIn = mVertices(2).y
            Dim AngSpaz = mVertices(2).z
            'lunghezza dell'arco: raggio per angolo sotteso
            Dim Sotteso As Double = raggio * AngSpaz

            If params.mStep <> 0 Then  'discretizza l'arco con passo fisso
                ' Arc length = radius × swept angle. Tot + 1 points at spacing mStep, starting at
                ' the start angle. Example: radius 10, swept π/2 (length 15.7), step 5 gives 4
                ' points at 0, 0.5, 1.0 and 1.5 rad past the start.
                Dim Tot As Double = Floor(Sotteso / params.mStep)
                'angolo di avanzamento sull'arco
                Dim sStep As Double = (params.mStep / raggio)
                For idx As Double = 0 To Tot
                    Dim ang = AngIn + idx * sStep
                    ' Resetting to Nothing zeroes all fields; z is then set to the centre elevation.
                    pToe = Nothing
                    pToe.x = Centro.x + raggio * Math.Cos(ang)
                    pToe.y = Centro.y - raggio * Math.Sin(ang)
                    pToe.z = Centro.z
                    params.points.Add(pToe)
                Next
            End If

            If params.n <> 0 Then  'senza step generato dall'operatore
                ' This makes n + 1 points, both ends of the arc included.
                Dim st As Double = AngSpaz / params.n
                'discretizza l'arco inserendo i vertici intermedi 
                For i = 0 To params.n
                    Dim ang = AngIn + i * st
                    pToe = Nothing
                    pToe.x = Centro.x + raggio * Math.Cos(ang)
                    pToe.y = Centro.y - raggio * Math.Sin(ang)
                    pToe.z = Centro.z
                    params.points.Add(pToe)
                Next
            End If
        End Sub

        Public Overrides Function IsSpecialVertex(index As Int32) As Boolean
            Return index > 1 ''vertex 1 is center
        End Function
    End Class
#End Region

#Region "Class point"
    Public Class PointEntity
        Inherits Disegno
        Public Sub New(owner As CubeEntDisPianta, uidValue As Int64)
            MyBase.New(owner, EntityTypeEnum.Point, uidValue)
        End Sub

        Public Overrides Function Clone() As Disegno
            Dim newClone As PointEntity = CubeEntDisPianta.AllocNewEntity(mOwner, _tipoEnt, -1) ''call protected Public(parent As CubeEntDisPianta, type As EntityTypeEnum, uidValue As Int64) --> auto select uidValue to avoid duplicate!
            CopyTo(newClone) ''copy all properties from self into clone
            Return newClone  ''return the new cloned instance
        End Function

        Public Overrides Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
            TranslateVerticesInRange(1, 1, dx, dy, dz)
        End Sub
        Public Overrides Function Get3DLimits() As coRect3d ''estremi 3D della entity
            Dim Limits As coRect3d
            ' min and max are set directly, not through Add, so a NaN vertex gives a NaN box
            ' rather than being skipped.
            Limits.min = mVertices(1)
            Limits.max = Limits.min
            Return Limits
        End Function

        Public Overrides Sub createPointsfromEntity(params As Disegno.createPointsParams)
        End Sub

        Public Overrides Function IsSpecialVertex(index As Int32) As Boolean
            Return False
        End Function
    End Class
    Public Class ProfileEntity
        Inherits Disegno

        Public Sub New(owner As CubeEntDisPianta, uidValue As Int64)
            MyBase.New(owner, EntityTypeEnum.Profile, uidValue)
        End Sub

        Public Overrides Function Clone() As Disegno
            Dim newClone As ProfileEntity = CubeEntDisPianta.AllocNewEntity(mOwner, _tipoEnt, -1) ''call protected Public(parent As CubeEntDisPianta, type As EntityTypeEnum, uidValue As Int64) --> auto select uidValue to avoid duplicate!
            CopyTo(newClone) ''copy all properties from self into clone
            Return newClone  ''return the new cloned instance
        End Function

        Public Overrides Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
            TranslateVerticesInRange(1, GetVertexCount, dx, dy, dz)
        End Sub
        Public Overrides Function Get3DLimits() As coRect3d
            Return GenericGet3DLimitsInRange(1, GetVertexCount)
        End Function

        Public Overrides Sub createPointsfromEntity(ByVal params As Disegno.createPointsParams)
        End Sub
        Public Overrides Function IsSpecialVertex(index As Int32) As Boolean
            Return False
        End Function
    End Class
#End Region

    Public Class Face3DEntity
        Inherits Disegno

        Public Sub New(owner As CubeEntDisPianta, uidValue As Int64)
            MyBase.New(owner, EntityTypeEnum.Face3D, uidValue)
            ' Count becomes 4: slot 0 plus three vertices at (0,0,0). Only these three are moved,
            ' bounded and sampled.
            SetVertexCount(3, True) 'classe base keep existing (there are no vertices)
        End Sub

        Public Overrides Function Clone() As Disegno
            Dim newClone As Face3DEntity = CubeEntDisPianta.AllocNewEntity(mOwner, _tipoEnt, -1) ''call protected Public(parent As CubeEntDisPianta, type As EntityTypeEnum, uidValue As Int64) --> auto select uidValue to avoid duplicate!
            CopyTo(newClone) ''copy all properties from self into clone
            Return newClone  ''return the new cloned instance
        End Function

        Public Overrides Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
            TranslateVerticesInRange(1, 3, dx, dy, dz)
        End Sub
        Public Overrides Function Get3DLimits() As coRect3d
            Return GenericGet3DLimitsInRange(1, 3)
        End Function

        Public Overrides Sub createPointsfromEntity(ByVal params As Disegno.createPointsParams)
            params.points.Clear() 'Svuota il vettore

            ' The perimeter is closed, so sampling runs round all three edges and back to vertex
            ' 1. As in PolylineEntity, l carries over between edges.
            Dim lTot = LunghezzaSpezzata(True)
            Dim n = GetVertexCount()
            If n <= 1 Then Exit Sub

            Dim l As Double = 0

            '' il ciclo FOR chiude la linea congiungendo l'ultimo vertice con il primo 

            For i = 1 To n
                Dim pt1 = mVertices(i)
                Dim pt2 = mVertices(1 + (i) Mod n)  '''' i successivi non sono altro che la combinazione dei precedenti
                Dim pt0 As co3d   ''punto di appoggio per creare il vertice da inserire nella matrice
                Dim dist = pt1.Dist3D(pt2)  ''distanza punto-punto in 3D
                If dist = 0 Then Continue For

                ' In this branch x, y and z of pt0 are assigned along the edge.
                If params.n <> 0 Then
                    Dim step0 = lTot / params.n
                    Dim dx = (pt2.x - pt1.x) / dist 'variazione di X al passaggio successivo
                    Dim dy = (pt2.y - pt1.y) / dist 'variazione di Y al passaggio successivo
                    Dim dz = (pt2.z - pt1.z) / dist 'variazione di Z al passaggio successivo
                    While l < dist
                        pt0.x = pt1.x + dx * l
                        pt0.y = pt1.y + dy * l
                        pt0.z = pt1.z + dz * l
                        params.points.Add(pt0)
                        l += step0
                    End While
                    l -= dist
                    If l < 0 Then l = 0
                ElseIf params.mStep <> 0 Then
                    Dim dx = (pt2.x - pt1.x) / dist 'variazione di X al passaggio successivo
                    Dim dy = (pt2.y - pt1.y) / dist 'variazione di Y al passaggio successivo
                    Dim dz = (pt2.z - pt1.z) / dist 'variazione di Z al passaggio successivo
                    While l < dist Or Abs(l - dist) < 0.001
                        pt0.x = pt1.x + dx * l
                        pt0.y = pt1.y + dy * l
                        pt0.z = pt1.z + dz * l
                        params.points.Add(pt0)
                        l += params.mStep
                    End While
                    l -= dist
                    If l < 0 Then l = 0
                End If
            Next
        End Sub

        Public Overrides Function IsSpecialVertex(index As Int32) As Boolean
            Return False
        End Function
    End Class
    Public Class DimensionEntity
        Inherits Disegno

        Public Sub New(owner As CubeEntDisPianta, uidValue As Int64)
            MyBase.New(owner, EntityTypeEnum.Dimension, uidValue)
        End Sub

        Public Overrides Function Clone() As Disegno
            Dim newClone As DimensionEntity = CubeEntDisPianta.AllocNewEntity(mOwner, _tipoEnt, -1) ''call protected Public(parent As CubeEntDisPianta, type As EntityTypeEnum, uidValue As Int64) --> auto select uidValue to avoid duplicate!
            CopyTo(newClone) ''copy all properties from self into clone
            Return newClone  ''return the new cloned instance
        End Function

        Public Overrides Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
            ' Vertices 1 to 9 are geometry. Higher ones, flagged by IsSpecialVertex, hold data
            ' such as the text rectangle settings and are neither moved nor bounded.
            TranslateVerticesInRange(1, 9, dx, dy, dz)
        End Sub
        Public Overrides Function Get3DLimits() As coRect3d
            Return GenericGet3DLimitsInRange(1, 9) ''I limiti del rettangolo che contine il testo non vanno associati
        End Function
        ''' <summary>
        ''' Reads vertex 9 as a corner, 11.x as rotation, 12.x as width and 12.y as height. VertRett
        ''' must have indices 1 to 4; index 0 is not written. Example with rotation 0: corners (x9,
        ''' y9 - h), (x9, y9), (x9 + w, y9), (x9 + w, y9 - h).
        ''' </summary>
        Public Sub RettangoloTesto(ByRef VertRett() As co2d)
            VertRett(1).x = mVertices(9).x - mVertices(12).y * Math.Sin(mVertices(11).x)
            VertRett(1).y = mVertices(9).y - mVertices(12).y * Math.Cos(mVertices(11).x)
            VertRett(2).x = mVertices(9).x
            VertRett(2).y = mVertices(9).y
            VertRett(3).x = VertRett(2).x + mVertices(12).x * Math.Sin(mVertices(11).x + PI / 2)
            VertRett(3).y = VertRett(2).y + mVertices(12).x * Math.Cos(mVertices(11).x + PI / 2)
            VertRett(4).x = VertRett(1).x + mVertices(12).x * Math.Sin(mVertices(11).x + PI / 2)
            VertRett(4).y = VertRett(1).y + mVertices(12).x * Math.Cos(mVertices(11).x + PI / 2)
        End Sub

        Public Overrides Sub createPointsfromEntity(ByVal params As Disegno.createPointsParams)
        End Sub

        Public Overrides Function IsSpecialVertex(index As Int32) As Boolean
            Return index > 9
        End Function
    End Class

    ''Dimensione verticale 
    Public Class ZDimensionEntity
        Inherits Disegno

        Public Sub New(owner As CubeEntDisPianta, uidValue As Int64)
            MyBase.New(owner, EntityTypeEnum.ZDimension, uidValue)
        End Sub

        Public Overrides Function Clone() As Disegno
            Dim newClone As ZDimensionEntity = CubeEntDisPianta.AllocNewEntity(mOwner, _tipoEnt, -1) ''call protected Public(parent As CubeEntDisPianta, type As EntityTypeEnum, uidValue As Int64) --> auto select uidValue to avoid duplicate!
            CopyTo(newClone) ''copy all properties from self into clone
            Return newClone  ''return the new cloned instance
        End Function

        Public Overrides Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
            ' Vertices 1 to 7 are geometry; those above 7 are special and stay put.
            TranslateVerticesInRange(1, 7, dx, dy, dz)
        End Sub
        Public Overrides Function Get3DLimits() As coRect3d
            Return GenericGet3DLimitsInRange(1, 7)
        End Function
        Public Overrides Sub createPointsfromEntity(ByVal params As Disegno.createPointsParams)
        End Sub

        Public Overrides Function IsSpecialVertex(index As Int32) As Boolean
            Return index > 7
        End Function
    End Class

    Public Class CrossSectionEntity
        Inherits Disegno

        Public Sub New(owner As CubeEntDisPianta, uidValue As Int64)
            MyBase.New(owner, EntityTypeEnum.CrossSection, uidValue)
        End Sub

        Public Overrides Function Clone() As Disegno
            Dim newClone As CrossSectionEntity = CubeEntDisPianta.AllocNewEntity(mOwner, _tipoEnt, -1) ''call protected Public(parent As CubeEntDisPianta, type As EntityTypeEnum, uidValue As Int64) --> auto select uidValue to avoid duplicate!
            CopyTo(newClone) ''copy all properties from self into clone
            Return newClone  ''return the new cloned instance
        End Function

        Public Overrides Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
            TranslateVerticesInRange(1, GetVertexCount, dx, dy, dz)
        End Sub
        Public Overrides Function Get3DLimits() As coRect3d
            Return GenericGet3DLimitsInRange(1, GetVertexCount)
        End Function

        Public Overrides Sub createPointsfromEntity(ByVal params As Disegno.createPointsParams)
        End Sub
        Public Overrides Function IsSpecialVertex(index As Int32) As Boolean
            Return False
        End Function
    End Class

    Public Class MultipleCrossSectionEntity
        Inherits Disegno

        Public Sub New(owner As CubeEntDisPianta, uidValue As Int64)
            MyBase.New(owner, EntityTypeEnum.MultipleCrossSection, uidValue)
        End Sub

        Public Overrides Function Clone() As Disegno
            Dim newClone As MultipleCrossSectionEntity = CubeEntDisPianta.AllocNewEntity(mOwner, _tipoEnt, -1) ''call protected Public(parent As CubeEntDisPianta, type As EntityTypeEnum, uidValue As Int64) --> auto select uidValue to avoid duplicate!
            CopyTo(newClone) ''copy all properties from self into clone
            Return newClone  ''return the new cloned instance
        End Function

        Public Overrides Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
            TranslateVerticesInRange(1, GetVertexCount, dx, dy, dz)
        End Sub
        Public Overrides Function Get3DLimits() As coRect3d
            Return GenericGet3DLimitsInRange(1, GetVertexCount)
        End Function
        Public Overrides Sub createPointsfromEntity(ByVal params As Disegno.createPointsParams)
        End Sub
        Public Overrides Function IsSpecialVertex(index As Int32) As Boolean
            Return False
        End Function
    End Class

    Public Class TextEntity
        Inherits Disegno

        Public Sub New(owner As CubeEntDisPianta, uidValue As Int64)
            MyBase.New(owner, EntityTypeEnum.Text, uidValue)
            ' Count 3: slot 0 holds width and height for RettangoloTesto, vertex 1 the position,
            ' vertex 2 the signed font size, rotation and transparency. All start at 0, so a new
            ' text is transparent.
            SetVertexCount(2, True)
        End Sub

        Public Overrides Function Clone() As Disegno
            Dim newClone As TextEntity = CubeEntDisPianta.AllocNewEntity(mOwner, _tipoEnt, -1) ''call protected Public(parent As CubeEntDisPianta, type As EntityTypeEnum, uidValue As Int64) --> auto select uidValue to avoid duplicate!
            CopyTo(newClone) ''copy all properties from self into clone
            Return newClone  ''return the new cloned instance
        End Function

        Public Overrides Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
            TranslateVerticesInRange(1, 1, dx, dy, dz)
        End Sub
        Public Overrides Function Get3DLimits() As coRect3d
            Return GenericGet3DLimitsInRange(1, 1)
        End Function
        Public Sub RettangoloTesto(ByRef VertRett() As co2d)
            Dim Angolo = getRotation()
            Dim CosAng = Math.Cos(Angolo)
            Dim SenAng = Math.Sin(Angolo)
            ' Slot 0 holds the text size: x is the width and y is the height. The box reaches 0.25
            ' height below the position and 0.7 height above it. Example: rotation 0 at (0,0),
            ' width 8, height 2 gives corners (0,-0.5), (0,1.4), (8,1.4), (8,-0.5). A positive
            ' angle turns the width direction from +X toward -Y.
            VertRett(1).x = mVertices(1).x - mVertices(0).y * 0.25 * SenAng
            VertRett(1).y = mVertices(1).y - mVertices(0).y * 0.25 * CosAng

            VertRett(2).x = mVertices(1).x + mVertices(0).y * 0.7 * SenAng
            VertRett(2).y = mVertices(1).y + mVertices(0).y * 0.7 * CosAng

            VertRett(3).x = VertRett(2).x + mVertices(0).x * CosAng
            VertRett(3).y = VertRett(2).y + mVertices(0).x * -SenAng

            VertRett(4).x = VertRett(1).x + mVertices(0).x * CosAng
            VertRett(4).y = VertRett(1).y + mVertices(0).x * -SenAng
        End Sub
        Public Overrides Sub createPointsfromEntity(ByVal params As Disegno.createPointsParams)
        End Sub

        Public Overrides Function IsSpecialVertex(index As Int32) As Boolean
            Return (index > 1) ''vertex 1 and 2 resp, position and fontsize,angleofrotation (vertex 1 maybe editable)
        End Function

        Function getPosition() As co3d
            Return GetVertexCoords(1)
        End Function
        Sub setPosition(pos As co3d)
            SetVertexCoords(1, pos)
        End Sub
        ''' <summary>
        ''' The sign of vertex 2 x is a flag: positive means resize by scale, negative means fixed
        ''' size. The magnitude is the size.
        ''' </summary>
        Function getFontSize() As Double
            Return Abs(GetVertexX(2))
        End Function
        Sub setFontSize(size As Double, Optional allowNegative As Boolean = False)
            ' Without allowNegative the sign is dropped, which switches resize-by-scale on. Pass
            ' allowNegative True to keep a fixed-size text fixed.
            SetVertexX(2, If(allowNegative, size, Math.Abs(size)))
        End Sub
        Function getResizeByScale() As Boolean
            ' A size of 0 reads as not resized by scale, and setResizeByScale cannot change that.
            Return GetVertexX(2) > 0
        End Function
        Sub setResizeByScale(yesNo As Boolean)
            setFontSize(getFontSize() * If(yesNo, 1, -1), True)
        End Sub

        Function getRotation() As Double
            Return GetVertexY(2)
        End Function
        Sub setRotation(angle As Double)
            SetVertexY(2, angle)
        End Sub


        ''' <summary>
        ''' Example: f = 2.5, scaling 0.5, zoom 4 gives 5. f = -2.5 gives 10, with scaling ignored.
        ''' </summary>
        Function getFontSizePossiblyScaled(scaling As Double, zoom As Double) As Double
            Dim f = GetVertexX(2)
            Dim fzs As Double
            If f < 0 Then
                fzs = -f * zoom
            Else
                ''font resize by scale
                fzs = f * scaling * zoom
            End If
            Return fzs
        End Function

        Function getIsTransparent() As Boolean
            ' Transparent means vertex 2 z is exactly 0; setIsTransparent stores 0 or 1.
            Return 0 = GetVertexZ(2)
        End Function
        Sub setIsTransparent(yesNo As Boolean)
            SetVertexZ(2, If(yesNo, 0, 1))
        End Sub
    End Class

    Structure Tri3D
        Dim v1, v2, v3 As co3d
        Dim DistBaric As Double
        Dim idBorderColor As Int16
        Dim FillColor As Double
        Dim Sel As Boolean
    End Structure
    '''' Record che trattano il libretto di rete e allineamento
    Structure LibrettoSelvabex
        Dim PtoStart As String
        Dim PtoEnd As String
        Dim AngCorr As Single
        Dim DescrSelvabex As String
        Dim Strumentale As Boolean
        Dim NomePtoRil() As String
        Dim Distanza() As Single
        Dim Squadro() As Single
        Dim DescrPtoRil() As String
        Dim CodePtoRil() As String
        Dim Escluso() As Boolean
    End Structure
    Structure LibrettoGPS
        Dim NomeStaz As String
        Dim HBase As Single
        Dim DescrStaz As String
        Dim Geocentriche As co3d
        Dim DataInizio As String
        Dim OraInizio As String
        Dim DataFine As String
        Dim OraFine As String
        Dim Base_RTK As Boolean
        Dim Mono_Doppia As Boolean
        Dim Gdop_Pdop As Boolean
        Dim NomePtoRil() As String
        Dim BaselinePtoRil() As co3d
        Dim HAntenna() As Single
        Dim DescrPtoRil() As String
        Dim CodePtoRil() As String
        Dim Matrice() As String
        Dim PGdop() As Single
        Dim Escluso() As Boolean
    End Structure
    ''Libretto quadri
    Structure LibrettoInquadramenti
        Dim NomePto As String
        Dim PosPto As co3d
        Dim DescrPto As String
    End Structure
    '''' Libretto di rete latitudine,longitudine
    Structure LibrettoLatLong
        Dim NomePtoRil As String
        Dim LatPtoRil As Double
        Dim LongPtoRil As Double
        Dim HEllPtoRil As Single
        Dim HAnt As Single
        Dim DescrPtoRil As String
        Dim CodePtoRil As String
        Dim Escluso As Boolean
    End Structure
    ''Libretto TPS
    Structure LibrettoTPS
        Dim NomeStaz As String
        Dim HStaz As Single
        Dim DescrStaz As String
        Dim NomePtoRil() As String
        Dim AzimPtoRil() As Single
        Dim ZenPtoRil() As Single
        Dim DistPtoRil() As Single
        Dim HPrPtoRil() As Single
        Dim DescrPtoRil() As String
        Dim CodePtoRil() As String
        Dim EsclusoXY() As Boolean
        Dim EsclusoZ() As Boolean
    End Structure
    ''Libretto Livellazione
    Structure LibrettoLivell
        Dim NomePtoStaz As String
        Dim NomePtoOss As String
        Dim HLivello As Single
        Dim Lettura As Single
    End Structure
    ''Libretto XYZ
    Structure LibrettoXYZ
        Dim NomePtoRil As String
        Dim PosPtoRil As co3d
        Dim DescrPtoRil As String
        Dim CodePtoRil As String
        Dim EsclusoXY As Boolean
        Dim EsclusoZ As Boolean
    End Structure

    Public Class TipoLinea
        Public Tipo As Short = -1 'Definisce se è standard o se è personalizzato
        Public MultiCaps As Boolean = False
        Public TipoRacc As Short = -1 'Tipo linea di default se non standard
        Public Nome As String = ""
        Public Pattern(0) As Single ''pattern values
    End Class

    Public Class RasterImage
        Private mOwner As CubeEntRaster
        Public Bmp As System.Drawing.Bitmap
        Public FileRaster As String
        Public FattScalaX As Single
        Public FattScalaY As Single
        Public Origine As co2d
        Public Layer As Short
        Public PaletteByLayer As Boolean
        Public TraspON As Boolean
        Public TraspColor As System.Drawing.Color
        Public IsModified As Boolean

        Public Sub New(owner As CubeEntRaster)
            mOwner = owner
            Bmp = Nothing
            FileRaster = ""
            FattScalaX = 1
            FattScalaY = 1
            Origine.x = 0
            Origine.y = 0
            Layer = owner.GetDocument.GetActiveLayerIndex
            PaletteByLayer = True
            TraspON = False
            TraspColor = System.Drawing.Color.Empty
        End Sub

        Public Function Clone() As RasterImage
            ' Bitmap is a reference type, so the clone shares the same Bmp object. IsModified is
            ' not copied and starts False.
            Dim o As RasterImage = New RasterImage(mOwner) With {.Bmp = Bmp, .FileRaster = FileRaster, .FattScalaX = FattScalaX, .FattScalaY = FattScalaY}
            o.Origine.x = Origine.x
            o.Origine.y = Origine.y
            o.Layer = Layer
            o.PaletteByLayer = PaletteByLayer
            o.TraspON = TraspON
            o.TraspColor = TraspColor
            Return o
        End Function
    End Class

    Public Class ListBoxItemWithID
        ''provides a wrapper to add (text,userdata) values to listbox
        Public text As String
        Public id As Int32

        Sub New(text As String, id As Int32)
            Me.text = text
            Me.id = id
        End Sub

        Function Clone() As ListBoxItemWithID
            Return New ListBoxItemWithID(text, id)
        End Function

        ''' <summary>
        ''' List controls show ToString, so the list displays text while id stays with the item.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return text
        End Function

    End Class  ''/------------------------------------------------------

#End Region

End Module
