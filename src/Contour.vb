''' <summary>
''' Turns scattered x, y, z points into contour polygons written as an XML document. ContourData
''' first resamples the points onto a regular grid through GridData, then traces that grid with
''' ContourGrid. Raw points arrive as a 1-based array whose first dimension holds x, y and z; the
''' grid comes back 1-based, indexed by component, column and row. Gridding records the grid's
''' extents in the m_dblGrid fields, and ContourGrid reads the z extents when it derives level
''' values itself, so gridding must run first on the same instance. ContourGrid follows each level
''' cell by cell, passing points to AddPointToContourLine and finished polygons to AddLine, which
''' also widens the ContourXMin to ContourYMax bounds.
''' </summary>
Public Class Contour

#Region " Private Variables "

    'data file
    Private m_strDataFile As String = ""
    ''' <summary>
    ''' GridDataWatson reads these extents to map x and y onto the unit square and back. It also
    ''' uses the z minimum to choose the value for grid nodes that received no estimate.
    ''' </summary>
    Private m_dblDataXMin As Double
    Private m_dblDataXMax As Double
    Private m_dblDataYMin As Double
    Private m_dblDataYMax As Double
    Private m_dblDataZMin As Double
    Private m_dblDataZMax As Double
    ''' <summary>
    ''' Stored and returned only through the Data property; the gridding methods take their points
    ''' as a parameter instead.
    ''' </summary>
    Private m_dblData(,) As Double
    Private m_strName As String = ""
    Private m_strUnits As String = ""

    'grid
    Private m_strGridFile As String = ""
    ''' <summary>
    ''' GridDataWatson reads this; with the default, it skips the triangulation step and grids by
    ''' inverse distance.
    ''' </summary>
    Private m_intGridMethod As GridMethodEnum = GridMethodEnum.conInverseDistance
    ''' <summary>
    ''' Extents of the last gridded result, written node by node by the gridding methods.
    ''' ContourGrid reads the z pair to derive default level values when no level limits are set.
    ''' </summary>
    Private m_dblGridXMin As Double
    Private m_dblGridXMax As Double
    Private m_dblGridYMin As Double
    Private m_dblGridYMax As Double
    Private m_dblGridZMin As Double
    Private m_dblGridZMax As Double
    ''' <summary>
    ''' Node counts per axis. With 41, the data's x range is split into 40 equal steps, and the
    ''' first and last nodes sit exactly on the data minimum and maximum. Values below 2 make the
    ''' spacing divide by zero.
    ''' </summary>
    Private m_intGridPointsX As Integer = 41
    Private m_intGridPointsY As Integer = 41
    ''' <summary>
    ''' Zero or less makes GridDataInverse use a fifth of the data's x range instead.
    ''' </summary>
    Private m_sngGridSearchRadius As Single = 0

    'contour
    Private m_strContourFile As String = ""
    Private m_intContourLevelType As ContourLevelTypeEnum = ContourLevelTypeEnum.conLinear
    ''' <summary>
    ''' ContourGrid falls back to 5 levels when this is below 1; it is ignored when explicit level
    ''' values are supplied.
    ''' </summary>
    Private m_intContourLevels As Integer = 6
    ''' <summary>
    ''' When both limits are zero, ContourGrid derives the range from the grid's z extents instead
    ''' of using these.
    ''' </summary>
    Private m_sngContourLevelMin As Single = 0
    Private m_sngContourLevelMax As Single = 0
    ''' <summary>
    ''' A one-element array (upper bound 0) is the signal for ContourGrid to compute levels.
    ''' Supplied arrays are read from index 1 up to their upper bound, so index 0 is ignored.
    ''' </summary>
    Private m_sngContourLevelValues(0) As Single
    ''' <summary>
    ''' End colours for CreateLevelColors, which interpolates each RGB channel between them across
    ''' the levels.
    ''' </summary>
    Private m_clrContourColorMin As Color = Color.Yellow
    Private m_clrContourColorMax As Color = Color.Red
    ''' <summary>
    ''' Read by level index alongside m_sngContourLevelValues, so it needs at least as many entries
    ''' as that array.
    ''' </summary>
    Private m_clrContourColors(0) As Color
    ''' <summary>
    ''' Third coordinate written for the first level; each following level adds
    ''' m_sngContourElevationSpacing. For example, 100 and 10 give 100, 110, 120 for levels 1 to 3.
    ''' </summary>
    Private m_sngContourElevation As Single = 0
    Private m_sngContourElevationSpacing As Single
    ''' <summary>
    ''' Bounding box of every vertex written by AddLine during the last ContourGrid run, in data
    ''' coordinates.
    ''' </summary>
    Private m_dblContourXMin As Double
    Private m_dblContourXMax As Double
    Private m_dblContourYMin As Double
    Private m_dblContourYMax As Double
    ''' <summary>
    ''' When True, a line that runs off the grid continues along the grid border until it meets the
    ''' level again, so open lines become closed polygons.
    ''' </summary>
    Private m_blnContourClosed As Boolean = True
    ''' <summary>
    ''' Elevation of the level being traced, set once per level in ContourGrid and appended by
    ''' AddLine as the third value of each vertex.
    ''' </summary>
    Private m_sngElevation As Single

#End Region

#Region " Properties "

    ''' <summary>
    ''' GridData grids by inverse distance whatever this holds. Only GridDataWatson switches on it,
    ''' handling conNaturalNeighbor, conTriangulation and conInverseDistance; other values leave its
    ''' nodes at the missing value.
    ''' </summary>
    Public Enum GridMethodEnum As Integer
        'Default constants
        conNone = 0
        conInverseDistance = 1
        conKriging = 2
        conMinCurvature = 3
        conShepards = 4
        conNaturalNeighbor = 5
        conNearestNeighbor = 6
        conRegression = 7
        conRadialBasis = 8
        conTriangulation = 9
    End Enum

    Public Enum ContourLevelTypeEnum As Integer
        conLinear = 0
        conLog = 1
    End Enum

    Public Property DataFile() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands back the stored array object itself, so changes made through the returned
    ''' array alter the instance's data.
    ''' </summary>
    Public Property Data() As Double(,)
        Get
            Return m_dblData
        End Get
        Set(ByVal Value As Double(,))
            m_dblData = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    Public Property Units() As String
        Get
            Return m_strUnits
        End Get
        Set(ByVal Value As String)
            m_strUnits = Value
        End Set
    End Property

    Public Property GridFile() As String
        Get
            Return m_strGridFile
        End Get
        Set(ByVal Value As String)
            m_strGridFile = Value
        End Set
    End Property

    Public Property GridMethod() As GridMethodEnum
        Get
            Return m_intGridMethod
        End Get
        Set(ByVal Value As GridMethodEnum)
            m_intGridMethod = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by both gridding methods as the number of nodes along x; it must be at least 2 for a
    ''' finite spacing.
    ''' </summary>
    Public Property GridPointsX() As Integer
        Get
            Return m_intGridPointsX
        End Get
        Set(ByVal Value As Integer)
            m_intGridPointsX = Value
        End Set
    End Property

    Public Property GridPointsY() As Integer
        Get
            Return m_intGridPointsY
        End Get
        Set(ByVal Value As Integer)
            m_intGridPointsY = Value
        End Set
    End Property

    ''' <summary>
    ''' A positive value limits which raw points influence a node in GridDataInverse; a point
    ''' exactly at the radius is excluded.
    ''' </summary>
    Public Property GridSearchRadius() As Single
        Get
            Return m_sngGridSearchRadius
        End Get
        Set(ByVal Value As Single)
            m_sngGridSearchRadius = Value
        End Set
    End Property

    Public Property ContourFile() As String
        Get
            Return m_strContourFile
        End Get
        Set(ByVal Value As String)
            m_strContourFile = Value
        End Set
    End Property

    Public Property ContourLevelType() As ContourLevelTypeEnum
        Get
            Return m_intContourLevelType
        End Get
        Set(ByVal Value As ContourLevelTypeEnum)
            m_intContourLevelType = Value
        End Set
    End Property

    ''' <summary>
    ''' Number of levels generated when ContourLevelValues has upper bound 0.
    ''' </summary>
    Public Property ContourLevels() As Integer
        Get
            Return m_intContourLevels
        End Get
        Set(ByVal Value As Integer)
            m_intContourLevels = Value
        End Set
    End Property

    ''' <summary>
    ''' Together with ContourLevelMax, gives the first and last generated level. Setting both to 0
    ''' means "derive from the grid", so a range from 0 to 0 cannot be requested.
    ''' </summary>
    Public Property ContourLevelMin() As Single
        Get
            Return m_sngContourLevelMin
        End Get
        Set(ByVal Value As Single)
            m_sngContourLevelMin = Value
        End Set
    End Property

    Public Property ContourLevelMax() As Single
        Get
            Return m_sngContourLevelMax
        End Get
        Set(ByVal Value As Single)
            m_sngContourLevelMax = Value
        End Set
    End Property

    ''' <summary>
    ''' 1-based list of explicit level values. Assigning any array with upper bound above 0 makes
    ''' ContourGrid use it, and ContourColors, instead of generating levels.
    ''' </summary>
    Public Property ContourLevelValues() As Single()
        Get
            Return m_sngContourLevelValues
        End Get
        Set(ByVal Value As Single())
            m_sngContourLevelValues = Value
        End Set
    End Property

    Public Property ContourColorMin() As Color
        Get
            Return m_clrContourColorMin
        End Get
        Set(ByVal Value As Color)
            m_clrContourColorMin = Value
        End Set
    End Property

    Public Property ContourColorMax() As Color
        Get
            Return m_clrContourColorMax
        End Get
        Set(ByVal Value As Color)
            m_clrContourColorMax = Value
        End Set
    End Property

    ''' <summary>
    ''' Colour for each explicit level, looked up by the same index as ContourLevelValues.
    ''' </summary>
    Public Property ContourColors() As Color()
        Get
            Return m_clrContourColors
        End Get
        Set(ByVal Value As Color())
            m_clrContourColors = Value
        End Set
    End Property

    ''' <summary>
    ''' Elevation of level 1. Each further level adds ContourElevationSpacing and becomes the third
    ''' coordinate of that level's vertices.
    ''' </summary>
    Public Property ContourElevation() As Single
        Get
            Return m_sngContourElevation
        End Get
        Set(ByVal Value As Single)
            m_sngContourElevation = Value
        End Set
    End Property

    Public Property ContourElevationSpacing() As Single
        Get
            Return m_sngContourElevationSpacing
        End Get
        Set(ByVal Value As Single)
            m_sngContourElevationSpacing = Value
        End Set
    End Property

    ''' <summary>
    ''' ContourGrid resets the four bounds to sentinels of about plus and minus 1e10, then AddLine
    ''' widens them. If no polygon is written, the minimum stays above the maximum.
    ''' </summary>
    Public Property ContourXMin() As Double
        Get
            Return m_dblContourXMin
        End Get
        Set(ByVal Value As Double)
            m_dblContourXMin = Value
        End Set
    End Property

    Public Property ContourXMax() As Double
        Get
            Return m_dblContourXMax
        End Get
        Set(ByVal Value As Double)
            m_dblContourXMax = Value
        End Set
    End Property

    Public Property ContourYMin() As Double
        Get
            Return m_dblContourYMin
        End Get
        Set(ByVal Value As Double)
            m_dblContourYMin = Value
        End Set
    End Property

    Public Property ContourYMax() As Double
        Get
            Return m_dblContourYMax
        End Get
        Set(ByVal Value As Double)
            m_dblContourYMax = Value
        End Set
    End Property

    ''' <summary>
    ''' Controls whether ContourGrid walks along the grid border to close lines that leave the grid.
    ''' </summary>
    Public Property ContourClosed() As Boolean
        Get
            Return m_blnContourClosed
        End Get
        Set(ByVal Value As Boolean)
            m_blnContourClosed = Value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Grids the raw points and contours the grid in one call. dblRawData must hold x, y and z in
    ''' rows 1 to 3 and at least one point from column 1; column 0 is ignored.
    ''' </summary>
    Friend Function ContourData(ByRef dblRawData(,) As Double) As Xml.XmlDocument
        Dim xmlDoc As New Xml.XmlDocument
        ' The gridded array also fills the m_dblGrid extent fields, which ContourGrid needs when
        ' it derives level values.
        Dim dblGriddedData(,,) As Double 'first dimension = x, y, z
        '                                 second dimension = x index of grid
        '                                 third dimension = y index of grid

        dblGriddedData = GridData(dblRawData)
        xmlDoc = ContourGrid(dblGriddedData)
        ContourData = xmlDoc

    End Function

    ''' <summary>
    ''' Always delegates to GridDataInverse; the GridMethod setting does not change the method used
    ''' here.
    ''' </summary>
    Friend Function GridData(ByRef dblRawData(,) As Double) As Double(,,)

        'grid the data using the assigned gridding method
        GridData = GridDataInverse(dblRawData)

    End Function

#Region " Grid "

    ''' <summary>
    ''' Builds a GridPointsX by GridPointsY lattice spanning the raw points' x and y extents. Each
    ''' node gets the average of the raw z values weighted by one over distance squared. Only points
    ''' inside the search radius count, and nodes with no such point get 0. Returns a (3, NX, NY)
    ''' array whose index-0 slots stay zero.
    ''' </summary>
    Private Function GridDataInverse(ByRef dblRawData(,) As Double) As Double(,,)

        'INVERSE DISTANCE TO NEAREST NEIGHBOR
        'Application: Takes irregularly located XYZ data and grids it
        'using inverse distance weighting. Only points within a maximum
        'search radius will be included to prevent isolated points from
        'affecting the output.
        '
        'ARGUMENTS
        'X(I)  - Input, X coordinate of each data point
        'Y(I)  - Input, Y coordinate of each data point
        'Z(I)  - Input, Z value at coordinates (X(I),Y(I))
        'N     - Input, number of data points
        'XMIN  - Input/Output, minimum X coordinate
        'XMAX  - Input/Output, maximum X coordinate
        'NX    - Input/Output, number of grid points in X direction
        'YMIN  - Input, minimum Y coordinate
        'YMAX  - Input/Output, maximum Y coordinate
        'NY    - Input/Output, number of grid points in Y direction
        'XY    - Output, contains the gridded data
        'SIZEX - Output, size of grid spacing in X direction
        'SIZEY - Output, size of grid spacing in Y direction
        'RADIU - Input, search radius for data points.
        '        If RADIU = 0 then sets radius to (XMAX-XMIN)*0.2
        '        Data points outside radius are ignored.
        '        Recommended value is 3.5*GridSpacing.

        Dim intPoints As Integer = 0
        Dim dblXMin As Double
        Dim dblXMax As Double
        Dim dblYMin As Double
        Dim dblYMax As Double
        Dim lngN As Integer
        Dim lngI As Integer
        Dim lngJ As Integer
        Dim lngNX As Integer
        Dim lngNY As Integer
        Dim sngDistance As Single
        Dim sngRadius As Single
        Dim sngPower As Single
        Dim sngSmall As Single
        Dim sngNumerator As Single
        Dim sngDenominator As Single
        Dim sngXSpacing As Single
        Dim sngYSpacing As Single
        Dim blnWithinRadius As Boolean
        Dim dblGriddedData(,,) As Double

        ' Any exception ends gridding and goes on to the caller.
        Try
            ' Upper bound of the point dimension, which is also the number of points because they
            ' start at index 1. Point 1 seeds the extents, so there must be at least one point.
            ' With a single point the x and y ranges are zero, which makes both the spacing and
            ' the default radius zero.
            lngN = UBound(dblRawData, 2)

            'replace existing data extents with first point
            dblXMin = dblRawData(1, 1)
            dblXMax = dblRawData(1, 1)
            dblYMin = dblRawData(2, 1)
            dblYMax = dblRawData(2, 1)
            'update grid extents with remaining raw data points
            For lngI = 2 To lngN
                ' The extents come from raw x and y only; z plays no part in placing the grid.
                dblXMin = Math.Min(dblXMin, dblRawData(1, lngI))
                dblXMax = Math.Max(dblXMax, dblRawData(1, lngI))
                dblYMin = Math.Min(dblYMin, dblRawData(2, lngI))
                dblYMax = Math.Max(dblYMax, dblRawData(2, lngI))
            Next lngI

            'set search radius
            If GridSearchRadius > 0 Then
                ' Taken unchanged, so a node can be affected only by points closer than this
                ' distance.
                sngRadius = GridSearchRadius
            Else
                sngRadius = (dblXMax - dblXMin) * 0.2
            End If

            'set power of inverse weighting (usually 2)
            sngPower = 2
            ' sngSmall is added to every distance before it is raised to the power. At 0 the
            ' weight is exactly one over distance squared.
            sngSmall = 0
            ' Copied once, so changing the properties during gridding has no effect on this run.
            lngNX = GridPointsX
            lngNY = GridPointsY
            ' For example, x from 0 to 100 with 41 points gives a spacing of 2.5. Node 1 is at 0
            ' and node 41 at 100.
            sngXSpacing = (dblXMax - dblXMin) / (lngNX - 1)
            sngYSpacing = (dblYMax - dblYMin) / (lngNY - 1)
            ' ReDim takes upper bounds, so this allocates 0..3 by 0..NX by 0..NY. The code uses
            ' only indices from 1.
            ReDim dblGriddedData(3, lngNX, lngNY)

            'grid data points
            For lngJ = 1 To lngNY
                For lngI = 1 To lngNX
                    'grid
                    dblGriddedData(1, lngI, lngJ) = dblXMin + (lngI - 1) * sngXSpacing
                    ' Node positions are computed from the index rather than accumulated, so
                    ' rounding does not build up across a row.
                    dblGriddedData(2, lngI, lngJ) = dblYMin + (lngJ - 1) * sngYSpacing
                    ' The sums are reset for every node; each node is a fresh average over all raw
                    ' points.
                    sngNumerator = 0
                    sngDenominator = 0
                    blnWithinRadius = False
                    ' lngN is reused as the point index. Its earlier value, the point count, is no
                    ' longer needed once the extents are known.
                    For lngN = 1 To UBound(dblRawData, 2)
                        ' Plain Euclidean distance in data units; x and y are not scaled against
                        ' each other.
                        sngDistance = Math.Sqrt( _
                            ((dblRawData(1, lngN) - dblGriddedData(1, lngI, lngJ)) ^ 2) + _
                            ((dblRawData(2, lngN) - dblGriddedData(2, lngI, lngJ)) ^ 2))

                        ' A point lying exactly on a node gets distance 0.001, i.e. weight
                        ' 1,000,000 with power 2. That swamps every other point, so the node takes
                        ' that point's z almost exactly, without a division by zero.
                        If sngDistance = 0 Then sngDistance = 0.001
                        ' A radius of 0 admits every point, so nodes are never left empty in that
                        ' case.
                        If (sngDistance < sngRadius) Or (sngRadius = 0) Then
                            'include data point if within search radius
                            sngNumerator = sngNumerator + (dblRawData(3, lngN) / (sngDistance + sngSmall) ^ sngPower)
                            ' Worked example: two points at distance 1 (z 10) and distance 2 (z
                            ' 20) give numerator 10 + 5 = 15 and denominator 1 + 0.25 = 1.25, so
                            ' the node gets z 12.
                            sngDenominator = sngDenominator + (1 / (sngDistance + sngSmall) ^ sngPower)
                            ' Records that at least one point reached this node; empty nodes take
                            ' the Else branch and get z 0.
                            blnWithinRadius = True
                        End If
                    Next lngN

                    'compute Z value
                    If blnWithinRadius = True Then
                        ' intPoints counts nodes that received data. The first such node seeds the
                        ' extent fields; later ones widen them.
                        intPoints = intPoints + 1
                        If sngDenominator > 0 Then dblGriddedData(3, lngI, lngJ) = sngNumerator / sngDenominator

                        'set grid extents
                        If intPoints = 1 Then
                            ' Only nodes with data set the extents. The 0 written to empty nodes
                            ' is not part of m_dblGridZMin and m_dblGridZMax, so it may lie
                            ' outside that range.
                            m_dblGridXMin = dblGriddedData(1, lngI, lngJ)
                            m_dblGridXMax = dblGriddedData(1, lngI, lngJ)
                            m_dblGridYMin = dblGriddedData(2, lngI, lngJ)
                            m_dblGridYMax = dblGriddedData(2, lngI, lngJ)
                            m_dblGridZMin = dblGriddedData(3, lngI, lngJ)
                            m_dblGridZMax = dblGriddedData(3, lngI, lngJ)
                        Else
                            m_dblGridXMin = Math.Min(m_dblGridXMin, dblGriddedData(1, lngI, lngJ))
                            m_dblGridXMax = Math.Max(m_dblGridXMax, dblGriddedData(1, lngI, lngJ))
                            m_dblGridYMin = Math.Min(m_dblGridYMin, dblGriddedData(2, lngI, lngJ))
                            m_dblGridYMax = Math.Max(m_dblGridYMax, dblGriddedData(2, lngI, lngJ))
                            m_dblGridZMin = Math.Min(m_dblGridZMin, dblGriddedData(3, lngI, lngJ))
                            m_dblGridZMax = Math.Max(m_dblGridZMax, dblGriddedData(3, lngI, lngJ))
                        End If
                    Else
                        'no points within radius
                        dblGriddedData(3, lngI, lngJ) = 0
                    End If
                Next lngI
            Next lngJ

        Catch ex As Exception
            Throw
        End Try

        'return data
        Return dblGriddedData

    End Function

    ''' <summary>
    ''' Normalises the points to the unit square and z to 0..1. It can estimate a slope at each
    ''' point, then triangulates the points with the circumcircle rule by inserting them one at a
    ''' time. Each grid node is then interpolated by natural neighbour, linear triangle or inverse
    ''' distance weighting, a correction towards each neighbour's tangent plane is optionally
    ''' blended in, and the result is converted back to data units.
    ''' </summary>
    Private Function GridDataWatson(ByRef dblRawData(,) As Double) As Double(,,)
        'Application: Takes irregularly located XYZ data and grids it
        'using Watson's natural neighbour algorithm. Grid points which did
        'not receive a value are set to the lower of zero and the data minimum.

        Dim blnTestData As Boolean
        ' The next group of locals tunes or carries intermediate results for the slope estimation
        ' and slope blending steps.
        Dim blnNormals As Boolean
        Dim dblBlend As Double
        Dim dblWeightPower As Double
        Dim dblSmall As Double
        Dim dblSharpness As Double
        Dim dblOffsetLength As Double
        Dim dblScaleX As Double
        Dim dblScaleY As Double
        Dim dblGriddedData(,,) As Double
        Dim dblMissing As Double
        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double
        Dim dblGridXMin As Double
        Dim dblGridXMax As Double
        Dim dblGridYMin As Double
        Dim dblGridYMax As Double
        Dim dblFactor As Double
        Dim dblRowPosition As Double
        Dim dblBase As Double
        Dim dblToggle As Double
        ' Rows 1..N hold data points in shuffled order; rows N+1..N+3 hold the three enclosing
        ' support points.
        Dim dblPoints(,) As Double  'normalised data: 1=x, 2=y, 3=z, 4=x slope, 5=y slope, 6=blending weight
        Dim dblCircles(,) As Double 'circumcircles: 1=centre x, 2=centre y, 3=radius squared
        Dim dblWeights() As Double
        Dim dblNormalSum As Double
        Dim dblPower As Double
        Dim dblInverseExponent As Double
        Dim dblShape As Double
        Dim dblExponent As Double
        Dim dblSpacingX As Double
        Dim dblSpacingY As Double
        Dim dblChange As Double
        Dim dblTest As Double
        Dim dblLength As Double
        Dim dblSign As Double
        Dim dblSum As Double
        Dim dblScaleZ As Double
        Dim dblGridX As Double
        Dim dblRowStartX As Double
        Dim dblGridY As Double
        Dim dblRowY As Double
        Dim dblRangeX As Double
        Dim dblOriginX As Double
        Dim dblRangeY As Double
        Dim dblOriginY As Double
        Dim intSlopeOption As Integer
        Dim intSlopeMethod As Integer
        Dim intGridMax As Integer
        Dim intGridMode As Integer
        Dim intGridX As Integer
        Dim intGridY As Integer
        Dim intGridPointsX As Integer
        Dim intGridPointsY As Integer
        Dim intPoint As Integer
        Dim intI As Integer
        Dim intJ As Integer
        Dim intK As Integer
        Dim intL As Integer
        Dim intFirst As Integer
        Dim intLast As Integer
        Dim intSkip As Integer
        Dim intInside As Integer
        Dim intNeighbours As Integer
        Dim intList As Integer
        Dim intEdges As Integer
        Dim intSwap As Integer
        Dim intEdgeCount As Integer
        Dim intFree As Integer
        Dim intNode As Integer
        Dim intItem As Integer
        Dim intCount As Integer
        Dim intSlotA As Integer
        Dim intSlotB As Integer
        Dim intPointer1 As Integer
        Dim intPointer2 As Integer
        Dim intPointer3 As Integer
        Dim intMaxTriangles As Integer
        Dim intPoints As Integer
        Dim intCircles As Integer
        Dim intRowDirection As Integer
        Dim intTriangles(,) As Integer
        Dim intFreeList() As Integer
        Dim intNeighbour() As Integer
        ' Scratch list of open edges, each given as two point indices, with room for 25 edges.
        Dim intEdge(25, 2) As Integer
        Dim dblExtent(2, 3) As Double   'row 1 = maximum, row 2 = minimum
        Dim dblSupport(3, 3) As Double
        Dim intListInfo(2, 2) As Integer
        Dim dblWork(3, 3) As Double
        Dim dblVertices(3, 2) As Double
        Dim dblOffsets(3, 3) As Double
        Dim intCorner(3, 2) As Integer
        Dim dblEstimates(3) As Double
        ' Value per visited grid node, indexed by the node counter intNode.
        Dim dblValues(2033) As Double
        Dim dblRowLimits(3) As Double
        Dim dblCorrections(50) As Double

        ' With slope option 0, the slope estimation block and every blending step are skipped;
        ' results are the plain interpolated values.
        intSlopeOption = 0
        intSlopeMethod = 0
        intGridPointsX = GridPointsX
        intGridPointsY = GridPointsY
        ' The larger node count; grid mode 2 uses it to size its row spacing and the node loop
        ' cap.
        intGridMax = Math.Max(intGridPointsX, intGridPointsY)
        ' dblSmall and dblSharpness shape only the slope blending curve. dblPower is the
        ' inverse-distance exponent: values of 8 or more switch that method to nearest data point.
        dblSmall = 1.5
        dblSharpness = 7
        dblPower = 3
        ' Mode 1 visits nodes row by row over the data extents and writes each into the output
        ' array at its column and row.
        intGridMode = 1

        'data extents
        dblExtent(1, 1) = -1.0E+37
        ' Row 1 holds maxima and row 2 minima for x, y and z. Starting at plus and minus 1e37 lets
        ' the first point replace them.
        dblExtent(1, 2) = -1.0E+37
        dblExtent(1, 3) = -1.0E+37
        dblExtent(2, 1) = 1.0E+37
        dblExtent(2, 2) = 1.0E+37
        dblExtent(2, 3) = 1.0E+37

        intPoints = UBound(dblRawData, 2)
        ' Each inserted point adds two triangles net to the single enclosing one, so 1 + 2N slots
        ' are used; 3N + 1 leaves headroom.
        intMaxTriangles = intPoints * 3 + 1
        ' Columns: 1 x, 2 y, 3 z, 4 and 5 slope terms, 6 blending weight.
        ReDim dblPoints(intPoints + 3, 6)
        ReDim dblCircles(intMaxTriangles, 3)
        ReDim intTriangles(intMaxTriangles, 3)
        ' intFreeList first holds the shuffle permutation and is later reused as a stack of
        ' reusable triangle slots.
        ReDim intFreeList(intMaxTriangles)
        ' Weights and neighbour indices are per point, since inverse distance can use every point
        ' as a neighbour.
        ReDim dblWeights(intPoints)
        ReDim intNeighbour(intPoints)
        ReDim dblCorrections(intPoints)
        ReDim dblWork(3, 3)

        'random reordering of the data points
        For intI = 1 To intPoints
            ' Starts as the identity permutation 1..N before swapping.
            intFreeList(intI) = intI
        Next intI
        ' Swaps each slot with a random one, so points are stored, and later inserted into the
        ' triangulation, in a random order.
        For intI = 1 To intPoints
            ' Rnd lies in [0, 1), so Int(Rnd * N + 0.5) lies in 0..N; the two clamps move 0 up to
            ' 1 and keep N as the highest index.
            intJ = CInt(Int(Rnd() * intPoints + 0.5))
            If intJ < 1 Then intJ = 1
            If intJ > intPoints Then intJ = intPoints
            intK = intFreeList(intI)
            intFreeList(intI) = intFreeList(intJ)
            intFreeList(intJ) = intK
        Next intI

        'move over data to normalize it to grid
        dblOriginX = m_dblDataXMin
        ' Origin and scale map the data extents onto 0..1. For example, x extents 100 and 300 send
        ' x = 200 to 0.5.
        dblOriginY = m_dblDataYMin
        dblScaleX = m_dblDataXMax - m_dblDataXMin
        dblScaleY = m_dblDataYMax - m_dblDataYMin
        If blnTestData Then
            dblOriginX = 0
            dblOriginY = 75
            dblScaleX = 750
            dblScaleY = 750
        End If

        For intJ = 1 To intPoints
            ' Data point intJ lands in the shuffled slot intFreeList(intJ).
            intI = intFreeList(intJ)
            dblPoints(intI, 1) = dblRawData(1, intJ)
            dblPoints(intI, 2) = dblRawData(2, intJ)
            dblPoints(intI, 3) = dblRawData(3, intJ)
            ' Division by the data range; a range of zero in x or y leaves no finite coordinates.
            dblPoints(intI, 1) = (dblPoints(intI, 1) - dblOriginX) / dblScaleX
            dblPoints(intI, 2) = (dblPoints(intI, 2) - dblOriginY) / dblScaleY

            'set data extent
            If dblExtent(1, 1) < dblPoints(intI, 1) Then dblExtent(1, 1) = dblPoints(intI, 1)
            ' Extents are taken over normalised x and y but raw z; z is normalised in the next
            ' loop using these z extents.
            If dblExtent(2, 1) > dblPoints(intI, 1) Then dblExtent(2, 1) = dblPoints(intI, 1)
            If dblExtent(1, 2) < dblPoints(intI, 2) Then dblExtent(1, 2) = dblPoints(intI, 2)
            If dblExtent(2, 2) > dblPoints(intI, 2) Then dblExtent(2, 2) = dblPoints(intI, 2)
            If dblExtent(1, 3) < dblPoints(intI, 3) Then dblExtent(1, 3) = dblPoints(intI, 3)
            If dblExtent(2, 3) > dblPoints(intI, 3) Then dblExtent(2, 3) = dblPoints(intI, 3)
        Next intJ

        ' With the data extents matching the stored ones these ranges are about 1. They scale the
        ' support triangle to enclose the points.
        dblRangeX = dblExtent(1, 1) - dblExtent(2, 1)
        dblRangeY = dblExtent(1, 2) - dblExtent(2, 2)
        ' z range used both to normalise z here and to convert interpolated values back at the
        ' end.
        dblScaleZ = dblExtent(1, 3) - dblExtent(2, 3)

        For intI = 1 To intPoints
            ' Shifts each point by a different tiny amount (point 7 moves 0.00007 in both x and
            ' y). Points with identical coordinates therefore never coincide, so the circumcentre
            ' solutions later do not meet a zero determinant from coincident points.
            dblPoints(intI, 1) = dblPoints(intI, 1) + 0.00001 * intI
            dblPoints(intI, 2) = dblPoints(intI, 2) + 0.00001 * intI
            ' For example, z from 50 to 150 maps z = 100 to 0.5.
            dblPoints(intI, 3) = (dblPoints(intI, 3) - dblExtent(2, 3)) / dblScaleZ
        Next intI

        'three support points enclosing all the data
        For intI = 1 To 3
            ' Support corners are (-1,-1), (5,-1) and (-1,5) in range units from the data minimum.
            ' With unit ranges the hypotenuse lies on x + y = 4, well beyond the unit square, so
            ' every point starts inside this triangle.
            Select Case intI
                Case 1
                    dblSupport(intI, 1) = -1
                    dblSupport(intI, 2) = -1
                    dblSupport(intI, 3) = 0
                    ' intCorner lists the triangle's edges as vertex pairs (1,2), (2,3), (3,1),
                    ' one per row.
                    intCorner(intI, 1) = 1
                    intCorner(intI, 2) = 2
                Case 2
                    dblSupport(intI, 1) = 5  'bigger than expected data
                    dblSupport(intI, 2) = -1 'smaller than expected data
                    dblSupport(intI, 3) = 0
                    intCorner(intI, 1) = 2
                    intCorner(intI, 2) = 3
                Case 3
                    dblSupport(intI, 1) = -1 'smaller than expected data
                    dblSupport(intI, 2) = 5  'bigger than expected data
                    ' The third column seeds the first circumcircle: centre (0, 0) with radius
                    ' squared 1e37, so the first inserted point always falls inside it.
                    dblSupport(intI, 3) = 1.0E+37
                    intCorner(intI, 1) = 3
                    intCorner(intI, 2) = 1
            End Select
            ' Support points have z 0, so they pull nearby interpolations toward the normalised
            ' minimum if ever used as neighbours.
            dblPoints(intI + intPoints, 1) = dblSupport(intI, 1) * dblRangeX + dblExtent(2, 1)
            dblPoints(intI + intPoints, 2) = dblSupport(intI, 2) * dblRangeY + dblExtent(2, 2)
            dblPoints(intI + intPoints, 3) = 0
        Next intI

        'estimate slopes at the data points
        If intSlopeOption = 1 Then
            ' Per data point, two triangulations are built in alternating slots. Odd slots (list
            ' 1) keep only the triangles around intPoint; even slots (list 2) triangulate every
            ' other point. intListInfo(1, list) counts a list's triangles, and intListInfo(2,
            ' list) is that list's pointer into intFreeList.
            For intPoint = 1 To intPoints
                For intI = 1 To 3
                    ' Slots 1 and 2 both start as the support triangle, one per list.
                    intTriangles(1, intI) = intPoints + intI
                    intTriangles(2, intI) = intPoints + intI
                    dblCircles(1, intI) = dblSupport(intI, 3)
                    dblCircles(2, intI) = dblSupport(intI, 3)
                Next intI
                For intI = 1 To intMaxTriangles
                    intFreeList(intI) = intI
                Next intI
                ' Each list starts with one triangle. Its free-slot stack begins at 3 (odd) or 4
                ' (even), and both stacks step by 2 so the lists never share a slot.
                intListInfo(1, 1) = 1
                intListInfo(1, 2) = 1
                intListInfo(2, 1) = 3
                intListInfo(2, 2) = 4
                ' First pass inserts only intPoint; intSkip is set past every real index, so
                ' nothing is skipped.
                intFirst = intPoint
                intLast = intPoint
                intSkip = intPoints + 4
                ' intList = CInt(1.5 + dblToggle) maps -0.5 to list 1 and 0.5 to list 2. In the
                ' first pass the toggle is flipped straight away, so intPoint goes into list 1
                ' with all edges kept, and the loop ends. In the second pass each other point goes
                ' into list 1 keeping only triangles that touch intPoint, then into list 2 with
                ' all triangles.
                dblBase = -0.5

                Do
                    For intI = intFirst To intLast
                        ' The second pass skips intPoint itself, so list 2 is the triangulation
                        ' without it.
                        If intI <> intSkip Then
                            dblToggle = dblBase
                            Do
                                intList = CInt(1.5 + dblToggle)
                                If intSkip > intPoints Then dblToggle = -dblToggle
                                dblChange = 0
                                intEdges = 0
                                ' Pointers start at -1 or 0 and advance by 2, visiting only this
                                ' list's odd or even slots.
                                intPointer1 = intList - 2

                                'remove triangles whose circumcircle holds the point
                                For intJ = 1 To intListInfo(1, intList)
                                    ' A first vertex of 0 marks a deleted triangle whose slot has
                                    ' not been reused yet; those slots are stepped over.
                                    Do
                                        'skip over archived triangles
                                        intPointer1 = intPointer1 + 2
                                    Loop While intTriangles(intPointer1, 1) = 0
                                    ' Circle test split in two so the y term is skipped once the x
                                    ' term alone already places the point outside.
                                    dblTest = dblCircles(intPointer1, 3) - (dblPoints(intI, 1) - dblCircles(intPointer1, 1)) ^ 2
                                    If dblTest < 0 Then Continue For
                                    dblTest = dblTest - (dblPoints(intI, 2) - dblCircles(intPointer1, 2)) ^ 2
                                    If dblTest < 0 Then Continue For
                                    ' The deleted triangle's slot goes back on this list's free
                                    ' stack; dblChange counts deletions minus insertions to update
                                    ' the triangle count.
                                    intListInfo(2, intList) = intListInfo(2, intList) - 2
                                    intFreeList(intListInfo(2, intList)) = intPointer1
                                    dblChange = dblChange - 1
                                    For intK = 1 To 3
                                        ' For k = 1, 2, 3 this picks the opposite edge (2,3),
                                        ' (1,3) or (1,2).
                                        intNode = 1
                                        If intNode = intK Then intNode = intNode + 1
                                        intItem = intNode + 1
                                        If intItem = intK Then intItem = intItem + 1
                                        If intEdges >= 1 Then
                                            intEdgeCount = intEdges
                                            For intL = 1 To intEdgeCount
                                                ' An edge already listed is removed from the list
                                                ' instead of added, so edges between two deleted
                                                ' triangles drop out and the cavity's boundary edges
                                                ' remain.
                                                If intTriangles(intPointer1, intNode) = intEdge(intL, 1) AndAlso intTriangles(intPointer1, intItem) = intEdge(intL, 2) Then
                                                    intEdge(intL, 1) = intEdge(intEdgeCount, 1)
                                                    intEdge(intL, 2) = intEdge(intEdgeCount, 2)
                                                    intEdges = intEdges - 1
                                                    GoTo NextSlopeEdge
                                                End If
                                            Next intL
                                        End If
                                        intEdges = intEdges + 1
                                        intEdge(intEdges, 1) = intTriangles(intPointer1, intNode)
                                        intEdge(intEdges, 2) = intTriangles(intPointer1, intItem)
NextSlopeEdge:
                                    Next intK
                                    ' Marks the slot as deleted for the skipping loops.
                                    intTriangles(intPointer1, 1) = 0
                                Next intJ

                                ' No boundary edges means no triangle's circumcircle held the
                                ' point, so nothing is rebuilt for this list.
                                If intEdges < 1 Then Exit Do

                                'build new triangles from the open edges
                                For intJ = 1 To intEdges
                                    ' With a non-positive toggle (list 1 in the second pass) only
                                    ' edges ending at intPoint form new triangles, keeping list 1
                                    ' limited to intPoint's neighbourhood.
                                    If dblToggle <= 0 AndAlso intEdge(intJ, 1) <> intPoint AndAlso intEdge(intJ, 2) <> intPoint Then Continue For
                                    For intK = 1 To 2
                                        ' Rows 1 and 2 hold each edge end's offset from the new
                                        ' point and the right side of its perpendicular bisector
                                        ' equation, dx*cx + dy*cy = dx*mx + dy*my.
                                        dblWork(intK, 1) = dblPoints(intEdge(intJ, intK), 1) - dblPoints(intI, 1)
                                        dblWork(intK, 2) = dblPoints(intEdge(intJ, intK), 2) - dblPoints(intI, 2)
                                        dblWork(intK, 3) = dblWork(intK, 1) * (dblPoints(intEdge(intJ, intK), 1) + dblPoints(intI, 1)) / 2 + dblWork(intK, 2) * (dblPoints(intEdge(intJ, intK), 2) + dblPoints(intI, 2)) / 2
                                    Next intK
                                    ' Determinant of the two bisector equations, solved for the
                                    ' circumcentre by Cramer's rule on the next two lines.
                                    dblTest = dblWork(1, 1) * dblWork(2, 2) - dblWork(2, 1) * dblWork(1, 2)
                                    dblCircles(intFreeList(intListInfo(2, intList)), 1) = (dblWork(1, 3) * dblWork(2, 2) - dblWork(2, 3) * dblWork(1, 2)) / dblTest
                                    dblCircles(intFreeList(intListInfo(2, intList)), 2) = (dblWork(1, 1) * dblWork(2, 3) - dblWork(2, 1) * dblWork(1, 3)) / dblTest
                                    ' Radius squared is measured from the new point, which lies on
                                    ' the circle by construction.
                                    dblCircles(intFreeList(intListInfo(2, intList)), 3) = (dblPoints(intI, 1) - dblCircles(intFreeList(intListInfo(2, intList)), 1)) ^ 2 + (dblPoints(intI, 2) - dblCircles(intFreeList(intListInfo(2, intList)), 2)) ^ 2
                                    intTriangles(intFreeList(intListInfo(2, intList)), 1) = intEdge(intJ, 1)
                                    intTriangles(intFreeList(intListInfo(2, intList)), 2) = intEdge(intJ, 2)
                                    intTriangles(intFreeList(intListInfo(2, intList)), 3) = intI
                                    intListInfo(2, intList) = intListInfo(2, intList) + 2
                                    dblChange = dblChange + 1
                                Next intJ
                                ' Applies the net change: new triangles minus deleted ones.
                                intListInfo(1, intList) = CInt(intListInfo(1, intList) + dblChange)
                                ' A positive toggle means list 2, or the single pass of the first
                                ' round, is finished for this point.
                                If dblToggle > 0 Then Exit Do
                                dblToggle = -dblToggle
                            Loop
                        End If
                    Next intI
                    ' After the first round (intFirst equals intLast) the range widens to every
                    ' point and intPoint becomes the skipped index.
                    If intLast > intFirst Then Exit Do
                    intFirst = 1
                    intLast = intPoints
                    intSkip = intPoint
                Loop

                'make all triangles anticlockwise
                For intI = 1 To 2
                    ' Orientation pass over both lists, so the cross products used below have a
                    ' consistent sign.
                    intPointer3 = intI - 2
                    For intJ = 1 To intListInfo(1, intI)
                        Do
                            intPointer3 = intPointer3 + 2
                        Loop While intTriangles(intPointer3, 1) = 0
                        ' Triangles whose first vertex is a support point are left as they are.
                        If intTriangles(intPointer3, 1) <= intPoints Then
                            For intK = 1 To 2
                                dblWork(1, intK) = dblPoints(intTriangles(intPointer3, 2), intK) - dblPoints(intTriangles(intPointer3, 1), intK)
                                dblWork(2, intK) = dblPoints(intTriangles(intPointer3, 3), intK) - dblPoints(intTriangles(intPointer3, 1), intK)
                            Next intK
                            ' A non-negative cross product already means anticlockwise (or
                            ' degenerate); otherwise vertices 2 and 3 are swapped.
                            If dblWork(1, 1) * dblWork(2, 2) - dblWork(1, 2) * dblWork(2, 1) >= 0 Then Continue For
                            intSwap = intTriangles(intPointer3, 3)
                            intTriangles(intPointer3, 3) = intTriangles(intPointer3, 2)
                            intTriangles(intPointer3, 2) = intSwap
                        End If
                    Next intJ
                Next intI

                blnNormals = (intSlopeMethod = 1)
                ' Method 0 estimates z by natural neighbour weights from list 2, at intPoint and
                ' at two points 0.0001 away in x and in y.
                If intSlopeMethod = 0 Then
                    'slopes from natural neighbour estimates at offset points
                    dblOffsets(1, 1) = dblPoints(intPoint, 1)
                    dblOffsets(1, 2) = dblPoints(intPoint, 2)
                    dblOffsets(2, 1) = dblOffsets(1, 1) + 0.0001
                    dblOffsets(2, 2) = dblOffsets(1, 2)
                    dblOffsets(3, 1) = dblOffsets(1, 1)
                    dblOffsets(3, 2) = dblOffsets(1, 2) + 0.0001
                    For intI = 1 To 3
                        intSlotA = 0
                        intSlotB = 0
                        intPointer1 = 0
                        ' List 2 excludes intPoint, so each estimate is what the other points
                        ' predict there.
                        For intJ = 1 To intListInfo(1, 2)
                            Do
                                intPointer1 = intPointer1 + 2
                            Loop While intTriangles(intPointer1, 1) = 0
                            If intTriangles(intPointer1, 1) <= intPoints Then
                                ' Only triangles whose circumcircle holds the offset point
                                ' contribute.
                                dblTest = dblCircles(intPointer1, 3) - (dblOffsets(intI, 1) - dblCircles(intPointer1, 1)) ^ 2
                                If dblTest < 0 Then Continue For
                                dblTest = dblTest - (dblOffsets(intI, 2) - dblCircles(intPointer1, 2)) ^ 2
                                If dblTest < 0 Then Continue For
                                ' For each edge, the circumcentre of its two ends and the offset
                                ' point is stored under the edge's second corner.
                                For intK = 1 To 3
                                    For intL = 1 To 2
                                        dblWork(intL, 1) = dblPoints(intTriangles(intPointer1, intCorner(intK, intL)), 1) - dblOffsets(intI, 1)
                                        dblWork(intL, 2) = dblPoints(intTriangles(intPointer1, intCorner(intK, intL)), 2) - dblOffsets(intI, 2)
                                        dblWork(intL, 3) = dblWork(intL, 1) * (dblPoints(intTriangles(intPointer1, intCorner(intK, intL)), 1) + dblOffsets(intI, 1)) / 2 + dblWork(intL, 2) * (dblPoints(intTriangles(intPointer1, intCorner(intK, intL)), 2) + dblOffsets(intI, 2)) / 2
                                    Next intL
                                    dblTest = dblWork(1, 1) * dblWork(2, 2) - dblWork(1, 2) * dblWork(2, 1)
                                    dblVertices(intCorner(intK, 2), 1) = (dblWork(1, 3) * dblWork(2, 2) - dblWork(2, 3) * dblWork(1, 2)) / dblTest
                                    dblVertices(intCorner(intK, 2), 2) = (dblWork(1, 1) * dblWork(2, 3) - dblWork(2, 1) * dblWork(1, 3)) / dblTest
                                Next intK
                                intCount = 0
                                For intK = 1 To 3
                                    ' Signed area formed by the two new circumcentres flanking
                                    ' vertex k and the triangle's own circumcentre. Summed over
                                    ' all such triangles, this is the weight credited to vertex k.
                                    dblWork(3, intK) = ((dblVertices(intCorner(intK, 1), 1) - dblCircles(intPointer1, 1)) * (dblVertices(intCorner(intK, 2), 2) - dblCircles(intPointer1, 2)) - (dblVertices(intCorner(intK, 2), 1) - dblCircles(intPointer1, 1)) * (dblVertices(intCorner(intK, 1), 2) - dblCircles(intPointer1, 2))) / 2
                                    If dblWork(3, intK) > 0 Then intCount = intCount + 1
                                Next intK
                                ' intSlotA is set when some triangle gives three positive area
                                ' parts.
                                If intCount > 2 Then intSlotA = 1
                                ' Weights for a vertex shared by several triangles are added into
                                ' one entry per distinct neighbour.
                                For intK = 1 To 3
                                    If intSlotB >= 1 Then
                                        For intL = 1 To intSlotB
                                            If intTriangles(intPointer1, intK) = intNeighbour(intL) Then
                                                dblWeights(intL) = dblWeights(intL) + dblWork(3, intK)
                                                GoTo NextSlopeVertex
                                            End If
                                        Next intL
                                    End If
                                    intSlotB = intSlotB + 1
                                    intNeighbour(intSlotB) = intTriangles(intPointer1, intK)
                                    dblWeights(intSlotB) = dblWork(3, intK)
NextSlopeVertex:
                                Next intK
                            End If
                        Next intJ
                        ' If no triangle gave three positive parts, the estimates are abandoned
                        ' and the normals method below is used instead.
                        If intSlotA < 1 Then
                            blnNormals = True
                            Exit For
                        End If
                        ' Weights are divided by their sum, so the estimate is a weighted average
                        ' of neighbour z values.
                        dblSum = 0
                        For intJ = 1 To intSlotB
                            dblSum = dblSum + dblWeights(intJ)
                        Next intJ
                        dblEstimates(intI) = 0
                        For intJ = 1 To intSlotB
                            dblWeights(intJ) = dblWeights(intJ) / dblSum
                            dblEstimates(intI) = dblEstimates(intI) + dblWeights(intJ) * dblPoints(intNeighbour(intJ), 3)
                        Next intJ
                    Next intI
                    If Not blnNormals Then
                        ' Column 6 holds how far the point's z departs from what its neighbours
                        ' predict; the blending step uses it as a weight.
                        dblPoints(intPoint, 6) = dblPoints(intPoint, 3) - dblEstimates(1)
                        dblPoints(intPoint, 4) = (dblEstimates(1) - dblEstimates(2)) / 0.0001
                        dblPoints(intPoint, 5) = (dblEstimates(1) - dblEstimates(3)) / 0.0001
                        Continue For
                    End If
                End If

                ' Sums the normals of the triangles around intPoint from list 1, each turned to
                ' point upward.
                If blnNormals Then
                    'slopes from the normals of the adjacent triangles
                    dblPoints(intPoint, 4) = 0
                    ' Columns 4 to 6 first accumulate the normal sum's x, y and z.
                    dblPoints(intPoint, 5) = 0
                    dblPoints(intPoint, 6) = 0
                    dblNormalSum = 0
                    ' Starting at -1 with steps of 2 visits list 1's odd slots.
                    intPointer2 = -1
                    For intI = 1 To intListInfo(1, 1)
                        Do
                            intPointer2 = intPointer2 + 2
                        Loop While intTriangles(intPointer2, 1) = 0
                        If intTriangles(intPointer2, 1) <= intPoints Then
                            For intJ = 1 To 2
                                For intK = 1 To 3
                                    dblWork(intJ, intK) = dblPoints(intTriangles(intPointer2, 1), intK) - dblPoints(intTriangles(intPointer2, intJ + 1), intK)
                                Next intK
                            Next intJ
                            ' Cross product of two edges from the first vertex; its length is
                            ' twice the triangle's area, so larger triangles weigh more.
                            dblWork(3, 1) = dblWork(1, 2) * dblWork(2, 3) - dblWork(2, 2) * dblWork(1, 3)
                            dblWork(3, 2) = dblWork(1, 3) * dblWork(2, 1) - dblWork(2, 3) * dblWork(1, 1)
                            dblWork(3, 3) = dblWork(1, 1) * dblWork(2, 2) - dblWork(2, 1) * dblWork(1, 2)
                            ' Normals with negative z are flipped so all point upward before
                            ' summing.
                            dblSign = 1
                            If dblWork(3, 3) < 0 Then dblSign = -1
                            dblLength = (dblWork(3, 1) ^ 2 + dblWork(3, 2) ^ 2 + dblWork(3, 3) ^ 2) ^ 0.5
                            dblNormalSum = dblNormalSum + dblLength
                            For intJ = 1 To 3
                                dblPoints(intPoint, intJ + 3) = dblPoints(intPoint, intJ + 3) + dblWork(3, intJ) * dblSign
                            Next intJ
                        End If
                    Next intI
                    dblLength = dblPoints(intPoint, 4) ^ 2 + dblPoints(intPoint, 5) ^ 2 + dblPoints(intPoint, 6) ^ 2
                    ' Weight = 1 - |sum of normals| / (sum of their lengths). All parallel normals
                    ' give 0; two equal normals at right angles give 1 - 0.707, about 0.29.
                    dblNormalSum = 1 - dblLength ^ 0.5 / dblNormalSum
                    ' Dividing by the z component turns the summed normal into plane slopes in the
                    ' same negated form as method 0.
                    dblPoints(intPoint, 4) = dblPoints(intPoint, 4) / dblPoints(intPoint, 6)
                    dblPoints(intPoint, 5) = dblPoints(intPoint, 5) / dblPoints(intPoint, 6)
                    dblPoints(intPoint, 6) = dblNormalSum
                    Continue For
                End If

                ' Method 2 fits a least-squares plane through the point and its list 1 neighbours.
                If intSlopeMethod <> 2 Then Continue For

                'slopes from a regression plane through the natural neighbours
                dblPoints(intPoint, 4) = 0
                ' Starts with the point itself: slopes cleared, fixed blending weight 0.2, and the
                ' point seeded into each sum below.
                dblPoints(intPoint, 5) = 0
                dblPoints(intPoint, 6) = 0.2
                intPointer2 = -1
                intNeighbour(1) = intPoint
                intSlotB = 1
                ' dblVertices column 1 holds sums of z, x*z and y*z. dblWork holds sums of x, x
                ' squared, y, x*y and y squared; intSlotB is the number of points.
                dblVertices(1, 1) = dblPoints(intPoint, 3)
                dblVertices(2, 1) = dblPoints(intPoint, 1) * dblPoints(intPoint, 3)
                dblVertices(3, 1) = dblPoints(intPoint, 2) * dblPoints(intPoint, 3)
                dblWork(2, 1) = dblPoints(intPoint, 1)
                dblWork(2, 2) = dblPoints(intPoint, 1) ^ 2
                dblWork(3, 1) = dblPoints(intPoint, 2)
                dblWork(3, 2) = dblPoints(intPoint, 1) * dblPoints(intPoint, 2)
                dblWork(3, 3) = dblPoints(intPoint, 2) ^ 2
                For intI = 1 To intListInfo(1, 1)
                    Do
                        intPointer2 = intPointer2 + 2
                    Loop While intTriangles(intPointer2, 1) = 0
                    If intTriangles(intPointer2, 1) <= intPoints Then
                        For intJ = 1 To 3
                            For intK = 1 To intSlotB
                                ' Each neighbour is counted once even when it appears in several
                                ' triangles.
                                If intTriangles(intPointer2, intJ) = intNeighbour(intK) Then GoTo NextRegressionVertex
                            Next intK
                            intSlotB = intSlotB + 1
                            intNeighbour(intSlotB) = intTriangles(intPointer2, intJ)
                            dblVertices(1, 1) = dblVertices(1, 1) + dblPoints(intNeighbour(intSlotB), 3)
                            dblVertices(2, 1) = dblVertices(2, 1) + dblPoints(intNeighbour(intSlotB), 1) * dblPoints(intNeighbour(intSlotB), 3)
                            dblVertices(3, 1) = dblVertices(3, 1) + dblPoints(intNeighbour(intSlotB), 2) * dblPoints(intNeighbour(intSlotB), 3)
                            dblWork(2, 1) = dblWork(2, 1) + dblPoints(intNeighbour(intSlotB), 1)
                            dblWork(2, 2) = dblWork(2, 2) + dblPoints(intNeighbour(intSlotB), 1) ^ 2
                            dblWork(3, 1) = dblWork(3, 1) + dblPoints(intNeighbour(intSlotB), 2)
                            dblWork(3, 2) = dblWork(3, 2) + dblPoints(intNeighbour(intSlotB), 1) * dblPoints(intNeighbour(intSlotB), 2)
                            dblWork(3, 3) = dblWork(3, 3) + dblPoints(intNeighbour(intSlotB), 2) ^ 2
NextRegressionVertex:
                        Next intJ
                    End If
                Next intI
                ' Determinant of the 3 by 3 normal equations for z = a + b*x + c*y.
                dblTest = intSlotB * (dblWork(2, 2) * dblWork(3, 3) - dblWork(3, 2) ^ 2) - dblWork(2, 1) * (dblWork(2, 1) * dblWork(3, 3) - dblWork(3, 1) * dblWork(3, 2)) + dblWork(3, 1) * (dblWork(2, 1) * dblWork(3, 2) - dblWork(3, 1) * dblWork(2, 2))
                ' b and c by Cramer's rule, stored negated to match the slope convention above.
                dblPoints(intPoint, 4) = -(intSlotB * (dblVertices(2, 1) * dblWork(3, 3) - dblWork(3, 2) * dblVertices(3, 1)) - dblVertices(1, 1) * (dblWork(2, 1) * dblWork(3, 3) - dblWork(3, 1) * dblWork(3, 2)) + dblWork(3, 1) * (dblWork(2, 1) * dblVertices(3, 1) - dblWork(3, 1) * dblVertices(2, 1))) / dblTest
                dblPoints(intPoint, 5) = -(intSlotB * (dblWork(2, 2) * dblVertices(3, 1) - dblWork(3, 2) * dblVertices(2, 1)) - dblWork(2, 1) * (dblWork(2, 1) * dblVertices(3, 1) - dblWork(3, 1) * dblVertices(2, 1)) + dblVertices(1, 1) * (dblWork(2, 1) * dblWork(3, 2) - dblWork(3, 1) * dblWork(2, 2))) / dblTest
            Next intPoint
        End If

        'triangulate all data points
        If GridMethod <> GridMethodEnum.conInverseDistance Then
            ' Triangulation of all points, needed by the natural neighbour and triangle methods;
            ' the inverse-distance method skips it.
            For intPoint = 1 To 3
                ' Slot 1 becomes the support triangle. Its circle values come from dblSupport's
                ' third column: centre (0, 0) and radius squared 1e37.
                intTriangles(1, intPoint) = intPoints + intPoint
                dblCircles(1, intPoint) = dblSupport(intPoint, 3)
            Next intPoint
            ' The free-slot stack starts as 1..max. intFree = 2 marks slot 2 as the next new slot,
            ' since slot 1 is taken.
            For intPoint = 1 To intMaxTriangles
                intFreeList(intPoint) = intPoint
            Next intPoint
            ' intCircles is how many slots are in use. Each insertion adds two net triangles,
            ' giving 1 + 2N after N points.
            intCircles = 1
            intFree = 2
            For intPoint = 1 To intPoints
                intCount = 0
                ' Every used slot is tested; removed triangles are always overwritten in the same
                ' pass, so none is left half-deleted.
                For intI = 1 To intCircles
                    dblTest = dblCircles(intI, 3) - (dblPoints(intPoint, 1) - dblCircles(intI, 1)) ^ 2
                    If dblTest < 0 Then Continue For
                    dblTest = dblTest - (dblPoints(intPoint, 2) - dblCircles(intI, 2)) ^ 2
                    If dblTest < 0 Then Continue For
                    ' Pushes the doomed slot so a new triangle reuses it first.
                    intFree = intFree - 1
                    intFreeList(intFree) = intI
                    ' Edges are collected as in the slope block: for k, the two other vertices,
                    ' with a repeat removing the listed edge.
                    For intJ = 1 To 3
                        intNode = 1
                        If intNode = intJ Then intNode = intNode + 1
                        intItem = intNode + 1
                        If intItem = intJ Then intItem = intItem + 1
                        If intCount >= 1 Then
                            intSlotB = intCount
                            For intK = 1 To intSlotB
                                If intTriangles(intI, intNode) = intEdge(intK, 1) AndAlso intTriangles(intI, intItem) = intEdge(intK, 2) Then
                                    intEdge(intK, 1) = intEdge(intSlotB, 1)
                                    intEdge(intK, 2) = intEdge(intSlotB, 2)
                                    intCount = intCount - 1
                                    GoTo NextTriangleEdge
                                End If
                            Next intK
                        End If
                        intCount = intCount + 1
                        intEdge(intCount, 1) = intTriangles(intI, intNode)
                        intEdge(intCount, 2) = intTriangles(intI, intItem)
NextTriangleEdge:
                    Next intJ
                Next intI
                ' One new triangle per cavity edge, each joining the edge to the new point and
                ' taking slots from the free stack.
                For intI = 1 To intCount
                    For intJ = 1 To 2
                        dblWork(intJ, 1) = dblPoints(intEdge(intI, intJ), 1) - dblPoints(intPoint, 1)
                        dblWork(intJ, 2) = dblPoints(intEdge(intI, intJ), 2) - dblPoints(intPoint, 2)
                        dblWork(intJ, 3) = dblWork(intJ, 1) * (dblPoints(intEdge(intI, intJ), 1) + dblPoints(intPoint, 1)) / 2
                        dblWork(intJ, 3) = dblWork(intJ, 3) + dblWork(intJ, 2) * (dblPoints(intEdge(intI, intJ), 2) + dblPoints(intPoint, 2)) / 2
                    Next intJ
                    ' Same bisector and Cramer solution as in the slope block, giving each new
                    ' triangle's circumcentre and radius squared.
                    dblTest = dblWork(1, 1) * dblWork(2, 2) - dblWork(2, 1) * dblWork(1, 2)
                    dblCircles(intFreeList(intFree), 1) = (dblWork(1, 3) * dblWork(2, 2) - dblWork(2, 3) * dblWork(1, 2)) / dblTest
                    dblCircles(intFreeList(intFree), 2) = (dblWork(1, 1) * dblWork(2, 3) - dblWork(2, 1) * dblWork(1, 3)) / dblTest
                    dblCircles(intFreeList(intFree), 3) = (dblPoints(intPoint, 1) - dblCircles(intFreeList(intFree), 1)) ^ 2 + (dblPoints(intPoint, 2) - dblCircles(intFreeList(intFree), 2)) ^ 2
                    intTriangles(intFreeList(intFree), 1) = intEdge(intI, 1)
                    intTriangles(intFreeList(intFree), 2) = intEdge(intI, 2)
                    intTriangles(intFreeList(intFree), 3) = intPoint
                    intFree = intFree + 1
                Next intI
                ' Boundary edges always outnumber deleted triangles by two, so the slot count
                ' grows by exactly 2.
                intCircles = intCircles + 2
            Next intPoint

            'make all triangles anticlockwise
            For intPoint = 1 To intCircles
                ' Triangles starting at a support point are skipped here, and also by the
                ' interpolation loops.
                If intTriangles(intPoint, 1) <= intPoints Then
                    For intI = 1 To 2
                        dblWork(1, intI) = dblPoints(intTriangles(intPoint, 2), intI) - dblPoints(intTriangles(intPoint, 1), intI)
                        dblWork(2, intI) = dblPoints(intTriangles(intPoint, 3), intI) - dblPoints(intTriangles(intPoint, 1), intI)
                    Next intI
                    If dblWork(1, 1) * dblWork(2, 2) - dblWork(1, 2) * dblWork(2, 1) >= 0 Then Continue For
                    intSlotA = intTriangles(intPoint, 3)
                    intTriangles(intPoint, 3) = intTriangles(intPoint, 2)
                    intTriangles(intPoint, 2) = intSlotA
                End If
            Next intPoint
        End If

        'interpolated grid
        intPoint = intGridMax + 1
        ' intPoint, intJ, intK and intL size grid mode 2 and cap the node loop. In mode 1 the loop
        ' instead ends once the row passes GridPointsY, e.g. after 41 × 41 = 1681 nodes.
        intJ = 2 * intPoint + 1
        intK = CInt(1 + Int(intGridMax / 1.7320508075688772))
        intL = intK * intJ + intPoint
        ' Marks nodes with no estimate; at conversion such nodes get the smaller of 0 and the
        ' data's z minimum.
        dblMissing = -999
        ' Output uses the same (component, column, row) layout as GridDataInverse.
        ReDim dblGriddedData(3, intGridPointsX, intGridPointsY)
        ' intGridX starts at 0 so the first increment in the loop lands on column 1 of row 1.
        If intGridMode = 1 Then
            intGridX = 0
            intGridY = 1
            ' In normalised units these become 0 and 1 when the stored data extents match the
            ' points, giving a spacing of 1/40 for 41 nodes.
            dblGridXMin = (m_dblDataXMin - dblOriginX) / dblScaleX
            dblGridXMax = (m_dblDataXMax - dblOriginX) / dblScaleX
            dblGridYMin = (m_dblDataYMin - dblOriginY) / dblScaleY
            dblGridYMax = (m_dblDataYMax - dblOriginY) / dblScaleY
            dblGridX = dblGridXMin
            dblGridY = dblGridYMax
            dblSpacingX = (dblGridXMax - dblGridXMin) / (intGridPointsX - 1)
            dblSpacingY = (dblGridYMax - dblGridYMin) / (intGridPointsY - 1)
        Else
            ' Mode 2 sweeps rows over the unit square in alternating directions, starting at the
            ' top, with row spacing 1/(2*intK).
            dblRowPosition = 1
            dblSpacingX = 1 / intGridMax
            dblSpacingY = 1 / (2 * intK)
            dblRowLimits(3) = 0.000001
            dblGridX = dblRowLimits(3)
            dblRowLimits(1) = 1.00001
            dblGridY = 1
            intRowDirection = 1
        End If

        ' One pass per grid node; dblGridX and dblGridY are the node's normalised position.
        For intNode = 1 To intL
            dblValues(intNode) = dblMissing
            If intGridMode = 1 Then
                ' Column advances first; past the last column it wraps to column 1 of the next
                ' row.
                intGridX = intGridX + 1
                If intGridX > intGridPointsX Then
                    intGridX = 1
                    intGridY = intGridY + 1
                End If
                ' Leaving the last row ends the node loop in mode 1.
                If intGridY > intGridPointsY Then Exit For
                dblGridX = dblGridXMin + (intGridX - 1) * dblSpacingX
                dblGridY = dblGridYMin + (intGridY - 1) * dblSpacingY
            Else
                dblRowStartX = dblGridX
                dblRowY = dblGridY
            End If

            ' Any other GridMethod value matches no case, so the node keeps the missing value.
            Select Case GridMethod
                Case GridMethodEnum.conNaturalNeighbor
                    ' intInside records whether a containing triangle gave three positive area
                    ' parts; without one the node is left missing.
                    intInside = 0
                    intNeighbours = 0
                    For intItem = 1 To intCircles
                        ' Only triangles whose first vertex is a data point are used.
                        If intTriangles(intItem, 1) <= intPoints Then
                            ' A node inside a triangle's circumcircle is a natural neighbour of
                            ' that triangle's vertices.
                            dblTest = dblCircles(intItem, 3) - (dblGridX - dblCircles(intItem, 1)) ^ 2
                            If dblTest < 0 Then Continue For
                            dblTest = dblTest - (dblGridY - dblCircles(intItem, 2)) ^ 2
                            If dblTest < 0 Then Continue For
                            ' For each edge, a near-zero cross product (|value| ≤ 0.000001) means
                            ' the node lies on the edge's line.
                            For intCount = 1 To 3
                                intSlotA = 1
                                If intSlotA = intCount Then intSlotA = intSlotA + 1
                                intSlotB = intSlotA + 1
                                If intSlotB = intCount Then intSlotB = intSlotB + 1
                                If Not (Math.Abs((dblPoints(intTriangles(intItem, intSlotB), 1) - dblPoints(intTriangles(intItem, intSlotA), 1)) * (dblGridY - dblPoints(intTriangles(intItem, intSlotA), 2)) - (dblGridX - dblPoints(intTriangles(intItem, intSlotA), 1)) * (dblPoints(intTriangles(intItem, intSlotB), 2) - dblPoints(intTriangles(intItem, intSlotA), 2))) > 0.000001) Then
                                    'grid point lies on a triangle edge so move it off slightly
                                    dblOffsetLength = Math.Abs(dblPoints(intTriangles(intItem, intSlotA), 2) - dblPoints(intTriangles(intItem, intSlotB), 2)) + Math.Abs(dblPoints(intTriangles(intItem, intSlotB), 1) - dblPoints(intTriangles(intItem, intSlotA), 1))
                                    ' The node moves 0.0001 along the edge's normal, scaled by the
                                    ' edge's |dx| + |dy|, so the circumcentre solutions below do
                                    ' not see collinear points. The moved position is also the one
                                    ' written to the output.
                                    dblGridX = dblGridX + (dblPoints(intTriangles(intItem, intSlotA), 2) - dblPoints(intTriangles(intItem, intSlotB), 2)) * 0.0001 / dblOffsetLength
                                    dblGridY = dblGridY + (dblPoints(intTriangles(intItem, intSlotB), 1) - dblPoints(intTriangles(intItem, intSlotA), 1)) * 0.0001 / dblOffsetLength
                                End If
                            Next intCount
                            ' Circumcentres of each edge with the node, as in the slope block.
                            For intCount = 1 To 3
                                For intSlotA = 1 To 2
                                    dblWork(intSlotA, 1) = dblPoints(intTriangles(intItem, intCorner(intCount, intSlotA)), 1) - dblGridX
                                    dblWork(intSlotA, 2) = dblPoints(intTriangles(intItem, intCorner(intCount, intSlotA)), 2) - dblGridY
                                    dblWork(intSlotA, 3) = dblWork(intSlotA, 1) * (dblPoints(intTriangles(intItem, intCorner(intCount, intSlotA)), 1) + dblGridX) / 2 + dblWork(intSlotA, 2) * (dblPoints(intTriangles(intItem, intCorner(intCount, intSlotA)), 2) + dblGridY) / 2
                                Next intSlotA
                                dblTest = dblWork(1, 1) * dblWork(2, 2) - dblWork(1, 2) * dblWork(2, 1)
                                dblVertices(intCorner(intCount, 2), 1) = (dblWork(1, 3) * dblWork(2, 2) - dblWork(2, 3) * dblWork(1, 2)) / dblTest
                                dblVertices(intCorner(intCount, 2), 2) = (dblWork(1, 1) * dblWork(2, 3) - dblWork(2, 1) * dblWork(1, 3)) / dblTest
                            Next intCount
                            intSkip = 0
                            For intCount = 1 To 3
                                ' Each area part is credited to vertex intCount; summed over all
                                ' circumcircles holding the node, these give the natural neighbour
                                ' weights.
                                dblWork(3, intCount) = ((dblVertices(intCorner(intCount, 1), 1) - dblCircles(intItem, 1)) * (dblVertices(intCorner(intCount, 2), 2) - dblCircles(intItem, 2)) - (dblVertices(intCorner(intCount, 2), 1) - dblCircles(intItem, 1)) * (dblVertices(intCorner(intCount, 1), 2) - dblCircles(intItem, 2))) / 2
                                If dblWork(3, intCount) > 0 Then intSkip = intSkip + 1
                            Next intCount
                            If intSkip > 2 Then intInside = 1
                            ' Weights for a vertex already listed are added to its entry;
                            ' otherwise it becomes a new neighbour.
                            For intCount = 1 To 3
                                If intNeighbours >= 1 Then
                                    For intSlotA = 1 To intNeighbours
                                        If intTriangles(intItem, intCount) = intNeighbour(intSlotA) Then
                                            dblWeights(intSlotA) = dblWeights(intSlotA) + dblWork(3, intCount)
                                            GoTo NextNeighbourVertex
                                        End If
                                    Next intSlotA
                                End If
                                intNeighbours = intNeighbours + 1
                                intNeighbour(intNeighbours) = intTriangles(intItem, intCount)
                                dblWeights(intNeighbours) = dblWork(3, intCount)
NextNeighbourVertex:
                            Next intCount
                        End If
                    Next intItem
                    ' No triangle gave three positive parts, so the value stays missing.
                    If intInside < 1 Then GoTo BlendDone
                    dblValues(intNode) = 0
                    dblSum = 0
                    For intItem = 1 To intNeighbours
                        dblSum = dblSum + dblWeights(intItem)
                    Next intItem
                    For intItem = 1 To intNeighbours
                        ' Normalised weights make the value a weighted average of normalised z, so
                        ' it stays within 0..1.
                        dblWeights(intItem) = dblWeights(intItem) / dblSum
                        dblValues(intNode) = dblValues(intNode) + dblWeights(intItem) * dblPoints(intNeighbour(intItem), 3)
                    Next intItem
                    ' With slope option 0 the value is final and the blending step is skipped.
                    If intSlopeOption < 1 Then GoTo BlendDone

                Case GridMethodEnum.conTriangulation
                    ' Linear interpolation inside the one triangle that contains the node.
                    intNeighbours = 0
                    For intItem = 1 To intCircles
                        If intTriangles(intItem, 1) <= intPoints Then
                            dblTest = dblCircles(intItem, 3) - (dblGridX - dblCircles(intItem, 1)) ^ 2
                            If dblTest < 0 Then Continue For
                            dblTest = dblTest - (dblGridY - dblCircles(intItem, 2)) ^ 2
                            If dblTest < 0 Then Continue For
                            intSkip = 0
                            For intCount = 1 To 3
                                ' Cross product of edge intCount with the node, which is twice the
                                ' area of the sub-triangle facing the opposite vertex.
                                dblWeights(intCount) = (dblPoints(intTriangles(intItem, intCorner(intCount, 2)), 1) - dblPoints(intTriangles(intItem, intCorner(intCount, 1)), 1)) * (dblGridY - dblPoints(intTriangles(intItem, intCorner(intCount, 1)), 2)) - (dblGridX - dblPoints(intTriangles(intItem, intCorner(intCount, 1)), 1)) * (dblPoints(intTriangles(intItem, intCorner(intCount, 2)), 2) - dblPoints(intTriangles(intItem, intCorner(intCount, 1)), 2))
                                ' 6 minus the edge's two corner numbers gives the opposite vertex:
                                ' edge (1,2) gives 3.
                                intNeighbour(intCount) = intTriangles(intItem, 6 - intCorner(intCount, 1) - intCorner(intCount, 2))
                                If dblWeights(intCount) > 0 Then intSkip = intSkip + 1
                            Next intCount
                            ' All three cross products positive means the node is strictly inside
                            ' this anticlockwise triangle.
                            If intSkip >= 3 Then
                                'grid point is inside this triangle
                                intNeighbours = 3
                                Exit For
                            End If
                        End If
                    Next intItem
                    ' A node outside every triangle stays missing.
                    If intNeighbours < 1 Then GoTo BlendDone
                    dblValues(intNode) = 0
                    dblSum = 0
                    ' The normalised sub-areas are barycentric weights; a node at the triangle's
                    ' centroid gets one third from each vertex.
                    For intItem = 1 To intNeighbours
                        dblSum = dblSum + dblWeights(intItem)
                    Next intItem
                    For intItem = 1 To intNeighbours
                        dblWeights(intItem) = dblWeights(intItem) / dblSum
                        dblValues(intNode) = dblValues(intNode) + dblWeights(intItem) * dblPoints(intNeighbour(intItem), 3)
                    Next intItem
                    If intSlopeOption < 1 Then GoTo BlendDone

                ' Uses every data point; no search radius applies in this method.
                Case GridMethodEnum.conInverseDistance
                    If dblPower < 8 Then
                        For intItem = 1 To intPoints
                            ' Weight 1 / d^dblPower with the default power 3. A node exactly on a
                            ' point makes d zero and this weight infinite.
                            dblWeights(intItem) = 1 / (((dblPoints(intItem, 1) - dblGridX) ^ 2 + (dblPoints(intItem, 2) - dblGridY) ^ 2) ^ 0.5) ^ dblPower
                            intNeighbour(intItem) = intItem
                        Next intItem
                        ' Every point counts as a neighbour, so the blending step would visit all
                        ' of them.
                        intNeighbours = intPoints
                        dblValues(intNode) = 0
                        dblSum = 0
                        For intItem = 1 To intNeighbours
                            dblSum = dblSum + dblWeights(intItem)
                        Next intItem
                        For intItem = 1 To intNeighbours
                            dblWeights(intItem) = dblWeights(intItem) / dblSum
                            dblValues(intNode) = dblValues(intNode) + dblWeights(intItem) * dblPoints(intNeighbour(intItem), 3)
                        Next intItem
                    Else
                        'nearest data point
                        dblWeights(1) = 1.0E+37
                        ' Nearest data point by squared distance; a tie keeps the later point
                        ' because the test is strictly greater.
                        For intItem = 1 To intPoints
                            dblSum = (dblPoints(intItem, 1) - dblGridX) ^ 2 + (dblPoints(intItem, 2) - dblGridY) ^ 2
                            If dblSum > dblWeights(1) Then Continue For
                            intNeighbour(1) = intItem
                            dblWeights(1) = dblSum
                        Next intItem
                        ' Copies the nearest point's z with no averaging.
                        dblValues(intNode) = dblPoints(intNeighbour(1), 3)
                    End If
                    If intSlopeOption < 1 Then GoTo BlendDone
                    ' With a power below 8, the inverse-distance value goes on to the blending
                    ' step.
                    If dblPower < 8 Then Exit Select
                    ' Value of the nearest point's tangent plane at the node.
                    dblValues(intNode) = dblPoints(intNeighbour(1), 4) * dblPoints(intNeighbour(1), 1) + dblPoints(intNeighbour(1), 5) * dblPoints(intNeighbour(1), 2) + dblPoints(intNeighbour(1), 3) - dblPoints(intNeighbour(1), 4) * dblGridX - dblPoints(intNeighbour(1), 5) * dblGridY
                    GoTo BlendDone
            End Select

            'blend in the slopes of the neighbours
            For intItem = 1 To intNeighbours
                ' Each neighbour's correction starts at 0. The loop stops at the first neighbour
                ' with a weight outside 0.00001..1 or a blending weight under 0.00001.
                dblCorrections(intItem) = 0
                If dblWeights(intItem) < 0.00001 Or dblWeights(intItem) > 1 Then Exit For
                If Math.Abs(dblPoints(intNeighbour(intItem), 6)) < 0.00001 Then Exit For
                ' shape = |column 6| + dblSmall and exponent = shape * dblSharpness. The weight is
                ' raised to that exponent and passed through an S-curve.
                dblShape = Math.Abs(dblPoints(intNeighbour(intItem), 6)) + dblSmall
                dblExponent = dblShape * dblSharpness
                dblInverseExponent = 1 / dblExponent
                dblWeightPower = dblWeights(intItem) ^ dblExponent
                dblBlend = dblWeightPower * 2
                ' The curve is mirrored about 0.5 so values above half approach 1 symmetrically.
                If dblWeightPower > 0.5 Then dblBlend = (1 - dblWeightPower) * 2
                dblBlend = dblBlend ^ dblShape / 2
                If dblWeightPower > 0.5 Then dblBlend = 1 - dblBlend
                ' Example with column 6 = 0.5: shape 2, exponent 14. A weight of 0.5 gives about
                ' 6.1e-5, the curve gives about 7.5e-9, and the factor is about 0.26. A weight of
                ' 1 gives a factor of 1.
                dblFactor = dblBlend ^ dblInverseExponent
                ' Correction = (neighbour's tangent-plane value at the node minus current value)
                ' times the factor. At a data point with weight 1 the value moves onto that
                ' point's plane.
                dblCorrections(intItem) = (dblPoints(intNeighbour(intItem), 4) * dblPoints(intNeighbour(intItem), 1) + dblPoints(intNeighbour(intItem), 5) * dblPoints(intNeighbour(intItem), 2) + dblPoints(intNeighbour(intItem), 3) - dblPoints(intNeighbour(intItem), 4) * dblGridX - dblPoints(intNeighbour(intItem), 5) * dblGridY - dblValues(intNode)) * dblFactor
            Next intItem
            ' Corrections are added only after all are computed, so each one is measured from the
            ' same unblended value.
            For intItem = 1 To intNeighbours
                dblValues(intNode) = dblValues(intNode) + dblCorrections(intItem)
            Next intItem

' Every path, including missing and unblended ones, arrives here to store the node.
BlendDone:
            'convert back to data coordinates
            dblX = dblGridX * dblScaleX + dblOriginX
            ' Undoes the normalisation. A node moved off a triangle edge is stored at its moved
            ' position.
            dblY = dblGridY * dblScaleY + dblOriginY
            ' Exact comparison works because a missing node still holds the -999 it was given.
            If dblValues(intNode) = dblMissing Then
                dblZ = Math.Min(0, m_dblDataZMin)
            Else
                ' Undoes the z normalisation; e.g. 0.5 with z from 50 to 150 gives 100.
                dblZ = dblValues(intNode) * dblScaleZ + dblExtent(2, 3)
            End If
            ' In mode 2 the column and row indices are not advanced by the loop.
            dblGriddedData(1, intGridX, intGridY) = dblX
            dblGriddedData(2, intGridX, intGridY) = dblY
            dblGriddedData(3, intGridX, intGridY) = dblZ

            'set grid extents
            If intGridX = 1 And intGridY = 1 Then
                ' The first node of the grid seeds the extents; later nodes only widen them.
                m_dblGridXMin = dblGriddedData(1, intGridX, intGridY)
                m_dblGridXMax = dblGriddedData(1, intGridX, intGridY)
                m_dblGridYMin = dblGriddedData(2, intGridX, intGridY)
                m_dblGridYMax = dblGriddedData(2, intGridX, intGridY)
                m_dblGridZMin = dblGriddedData(3, intGridX, intGridY)
                m_dblGridZMax = dblGriddedData(3, intGridX, intGridY)
            Else
                m_dblGridXMin = Math.Min(m_dblGridXMin, dblGriddedData(1, intGridX, intGridY))
                m_dblGridXMax = Math.Max(m_dblGridXMax, dblGriddedData(1, intGridX, intGridY))
                m_dblGridYMin = Math.Min(m_dblGridYMin, dblGriddedData(2, intGridX, intGridY))
                m_dblGridYMax = Math.Max(m_dblGridYMax, dblGriddedData(2, intGridX, intGridY))
                m_dblGridZMin = Math.Min(m_dblGridZMin, dblGriddedData(3, intGridX, intGridY))
                m_dblGridZMax = Math.Max(m_dblGridZMax, dblGriddedData(3, intGridX, intGridY))
                ' NaN fails both comparisons, so NaN and values beyond 1e37 reset the z extents to
                ' 0.
                If Not (m_dblGridZMin > -1.0E+37 And m_dblGridZMin < 1.0E+37) Then m_dblGridZMin = 0
                If Not (m_dblGridZMax > -1.0E+37 And m_dblGridZMax < 1.0E+37) Then m_dblGridZMax = 0
            End If

            If intGridMode = 2 Then
                ' Mode 2 steps along the row in the current direction and shifts the row start by
                ' half a step each time the row position passes 0.
                dblRowPosition = dblRowPosition + dblSpacingX * intRowDirection
                If dblRowPosition <= 0 Then
                    dblRowStartX = dblRowStartX + dblSpacingX / 2
                    dblRowPosition = 1.001 - dblSpacingX
                End If
                dblGridX = dblRowStartX + dblSpacingX * intRowDirection
                dblGridY = dblRowY
                ' Still inside the row limits, so the next node is on the same row.
                If intRowDirection * dblGridX < dblRowLimits(2 - intRowDirection) Then Continue For
                ' The direction reverses, x restarts at the limit for the new direction, and y
                ' moves down one row.
                intRowDirection = 0 - intRowDirection
                dblGridX = dblRowLimits(2 + intRowDirection)
                dblGridY = dblGridY - dblSpacingY
                dblRowPosition = intRowDirection
            End If
        Next intNode

        'return data
        Return dblGriddedData

    End Function

#End Region

#Region " Contour "

    ''' <summary>
    ''' Traces contour lines for each level over a (component, column, row) grid and returns them as
    ''' XML. Under a root Contour node, each Level holds value, color and one Polygon per line, with
    ''' coordinates as "x,y,elevation" triples. Each line starts from the first horizontal edge in a
    ''' row that crosses the level. It then follows the crossing around the low node, and edges it
    ''' crosses are marked so it is not started again.
    ''' </summary>
    Friend Function ContourGrid(ByRef dblGriddedData(,,) As Double) As Xml.XmlDocument
        'dblGriddedData dimensions:-
        '   first - elements are 1=X, 2=Y, 3=Z
        '   second - X index of grid
        '   third - Y index of grid

        Dim dblPrevX As Double
        Dim dblPrevY As Double
        Dim intPoints As Integer  'index of last coordinate in array dblCoords
        Dim blnTurn As Boolean
        Dim blnFirst As Boolean
        Dim blnUsed() As Boolean
        Dim clrColors() As Color
        Dim dblOffsetX As Double
        Dim dblOffsetY As Double
        Dim dblX As Double
        Dim dblY As Double
        Dim dblSwap As Double
        Dim dblXOrigin As Double
        Dim dblYOrigin As Double
        Dim xmlDoc As New Xml.XmlDocument
        ' Vertices buffered for one line. A longer line is flushed by AddPointToContourLine into
        ' consecutive Polygon elements that share their joining vertex.
        Dim intPointsMax As Integer = 10000
        Dim dblCoords(2, intPointsMax) As Double 'first dim=x,y; second dim=index of coordinate
        Dim intDirection As Integer
        Dim intLevel As Integer
        Dim intPassX As Integer
        Dim intPassY As Integer
        Dim intStub As Integer
        Dim intKeep As Integer
        Dim intLevels As Integer
        Dim intLine As Integer
        Dim intNextRow As Integer
        Dim intStubs As Integer
        ' Upper bounds of the column and row dimensions; with the 1-based layout these equal the
        ' node counts.
        Dim intMaxX As Integer = UBound(dblGriddedData, 2)
        Dim intMaxY As Integer = UBound(dblGriddedData, 3)
        ' Capacity of the stub list, one entry per grid node.
        Dim intStubThreshold As Integer = intMaxX * intMaxY
        Dim intStubX() As Integer
        Dim intStubY() As Integer
        Dim intColumn As Integer
        Dim intRow As Integer
        Dim intMinX As Integer
        Dim intMinY As Integer
        Dim intStartX0 As Integer
        Dim intStartY0 As Integer
        Dim intStartX1 As Integer
        Dim intStartY1 As Integer
        Dim intX0 As Integer 'x grid index of endpoint 0
        Dim intY0 As Integer 'y grid index of endpoint 0
        Dim intX1 As Integer 'x grid index of endpoint 1
        Dim intY1 As Integer 'y grid index of endpoint 1
        Dim intStepX As Integer
        Dim intStepY As Integer
        Dim intTurnX As Integer
        Dim intTurnY As Integer
        Dim intCornerX As Integer
        Dim intCornerY As Integer
        Dim intTempX As Integer
        Dim intTempY As Integer
        Dim intStubColumn As Integer
        Dim intStubRow As Integer
        Dim lngColor As Long
        Dim nContour As Xml.XmlNode
        Dim nLevel As Xml.XmlNode
        Dim sngDistance As Single
        Dim sngLevel As Single
        Dim sngLevels() As Single
        Dim sngDeltaX As Single
        Dim sngDeltaY As Single
        Dim sngValue0 As Single
        Dim sngValue1 As Single
        Dim sngCellX As Single
        Dim sngCellY As Single
        Dim sngMinLevel As Single
        Dim sngZ(,) As Single

        ' z is narrowed to Single for the crossing tests and for Distance.
        ReDim sngZ(intMaxX, intMaxY)
        ' blnUsed is indexed by column and marks the current row's horizontal edge between that
        ' column and the one to its left.
        ReDim blnUsed(intMaxX)
        ' Stubs remember horizontal edges on later rows that a line has already crossed.
        ReDim intStubX(intStubThreshold)
        ReDim intStubY(intStubThreshold)

        'copy data values to grid values
        For intPassX = 1 To intMaxX
            ' Only z is copied; positions are rebuilt from the cell size and origin, so the grid
            ' must be evenly spaced.
            For intPassY = 1 To intMaxY
                sngZ(intPassX, intPassY) = dblGriddedData(3, intPassX, intPassY)
            Next intPassY
        Next intPassX

        'grid cell size and origin
        sngCellX = dblGriddedData(1, 2, 1) - dblGriddedData(1, 1, 1)
        ' Cell size comes from the first two nodes on each axis, so at least two columns and two
        ' rows are needed.
        sngCellY = dblGriddedData(2, 1, 2) - dblGriddedData(2, 1, 1)
        ' The half-cell offset here cancels the one added to every vertex. Example: first node x
        ' 100 and cell 2.5 give origin 98.75; a crossing 0.4 of the way past column 3 yields (2.4
        ' × 2.5 + 1.25) + 98.75 = 106.
        dblXOrigin = dblGriddedData(1, 1, 1) - sngCellX * 0.5
        dblYOrigin = dblGriddedData(2, 1, 1) - sngCellY * 0.5

        'reset contour bounds
        ContourXMin = 9.999999999E+9
        ' Sentinels that the first written vertex replaces; AddLine widens these as polygons are
        ' written.
        ContourXMax = -9.999999999E+9
        ContourYMin = 9.999999999E+9
        ContourYMax = -9.999999999E+9

        'set grid step size-half cell size
        sngDeltaX = sngCellX / 2
        ' Half a cell, added to every vertex position and cancelled by the half-cell shift in the
        ' origin.
        sngDeltaY = sngCellY / 2

        'grid limits
        intMinX = 1
        ' Grid traversal and the off-grid tests work on indices 1..intMaxX and 1..intMaxY.
        intMinY = 1

        'create root element for data set
        nContour = xmlDoc.CreateNode(Xml.XmlNodeType.Element, "Contour", vbNullString)
        ' The root element holds one Level child per contour level, in level order.
        xmlDoc.AppendChild(nContour)

        ' The default one-element ContourLevelValues array has upper bound 0, which selects
        ' generated levels.
        If UBound(ContourLevelValues, 1) = 0 Then
            'calculate contour line elevations and colors
            intLevels = ContourLevels
            ' The count falls back to 5 when ContourLevels is below 1.
            If intLevels < 1 Then intLevels = 5

            ' With no limits set, the range runs from 15% above the grid's z minimum to its
            ' maximum; these extents come from the preceding gridding run.
            If ContourLevelMin = 0 And ContourLevelMax = 0 Then
                'no level limits entered so compute from data
                sngMinLevel = CSng(m_dblGridZMin + (m_dblGridZMax - m_dblGridZMin) * 0.15)
                ' Example: grid z 0..100 with 6 levels gives a minimum of 15 and steps of 17: 15,
                ' 32, 49, 66, 83, 100.
                sngLevels = CreateLevelValues(intLevels, sngMinLevel, CSng(m_dblGridZMax))
                clrColors = CreateLevelColors(intLevels)
            Else
                'use specified level limits
                sngLevels = CreateLevelValues(intLevels, ContourLevelMin, ContourLevelMax)
                ' Explicit limits are used as given, including a minimum above the maximum, which
                ' produces descending levels.
                clrColors = CreateLevelColors(intLevels)
            End If
        Else
            'use specified levels and colors
            sngLevels = ContourLevelValues
            ' Caller arrays are used directly; ContourColors must cover every index of
            ' ContourLevelValues.
            clrColors = ContourColors
            ' The level count is the values array's upper bound, since its index 0 is ignored.
            intLevels = UBound(sngLevels, 1)
        End If

        'create each level
        For intLevel = 1 To intLevels
            'set elevation of level
            m_sngElevation = ContourElevation + (intLevel - 1) * ContourElevationSpacing

            'get level value
            sngLevel = sngLevels(intLevel)

            'get color
            lngColor = clrColors(intLevel).ToArgb

            'create level node in xml file
            nLevel = xmlDoc.CreateNode(Xml.XmlNodeType.Element, "Level", vbNullString)
            ' Each level's elevation is ContourElevation plus (level − 1) × spacing. Its colour is
            ' written as the signed ToArgb integer, so an opaque red appears as -65536.
            nContour.AppendChild(nLevel)

            'create value element
            Call CreateElement(xmlDoc, nLevel, "value", sngLevel.ToString)

            'create color element
            Call CreateElement(xmlDoc, nLevel, "color", lngColor.ToString)

            ' intLine counts Polygon elements per level and is bumped by AddLine.
            intLine = 0
            sngDistance = 0
            ' Stubs are per level; each level starts with none.
            intStubs = 0

            ' Marks are cleared per level so every level scans all edges.
            For intPassX = 1 To intMaxX
                blnUsed(intPassX) = False
            Next intPassX

            'search each row for the start of a contour line
            For intRow = intMinY To intMaxY
                ' Starting edges are horizontal only, between column - 1 and column.
                For intColumn = intMinX + 1 To intMaxX
                    ' An edge already crossed by an earlier line of this level is skipped.
                    If Not blnUsed(intColumn) Then
                        sngValue0 = sngZ(intColumn - 1, intRow)
                        sngValue1 = sngZ(intColumn, intRow)

                        ' Endpoint 0 is always strictly below the level and endpoint 1 at or above
                        ' it. Distance relies on that to keep its denominator non-zero. With level
                        ' 50, values 40 and 60 start a line; 50 and 50 do not.
                        If sngValue0 < sngLevel And sngLevel <= sngValue1 Then
                            ' The low node becomes endpoint 0 whichever side it is on.
                            intStartX0 = intColumn - 1
                            intStartX1 = intColumn
                        ElseIf sngValue1 < sngLevel And sngLevel <= sngValue0 Then
                            intStartX0 = intColumn
                            intStartX1 = intColumn - 1
                        Else
                            'level does not cross this cell edge
                            Continue For
                        End If

                        ' A start edge lies entirely on the current row.
                        intStartY0 = intRow
                        intStartY1 = intRow

                        'follow the line in both directions
                        For intDirection = 1 To -1 Step -2
                            ' intDirection 1 then -1 traces both ways from the start edge; a line
                            ' that closes in the first direction skips the second.
                            intX0 = intStartX0
                            intY0 = intStartY0
                            intX1 = intStartX1
                            intY1 = intStartY1
                            ' blnFirst makes the first crossing start a fresh point list; blnTurn
                            ' records whether the last step pivoted onto a new low node.
                            blnFirst = True
                            blnTurn = False
                            ' The step is the unit offset from endpoint 0 to endpoint 1; it can be
                            ' axial or diagonal.
                            intStepX = intX1 - intX0
                            intStepY = intY1 - intY0

                            ' Each pass writes one crossing, then rotates the probe around the low
                            ' node to find the next one.
                            Do
                                'find intersection with level
                                sngDistance = Distance(sngLevel, intX0, intY0, intStepX, intStepY, sngZ)
                                ' Distance returns the fraction of the way from endpoint 0 to
                                ' endpoint 1 where the level falls.
                                dblOffsetX = sngDistance * intStepX
                                dblOffsetY = sngDistance * intStepY
                                ' Grid-local position; AddPointToContourLine adds the origin to
                                ' give data coordinates.
                                dblX = (intX0 - 1 + dblOffsetX) * sngCellX + sngDeltaX
                                dblY = (intY0 - 1 + dblOffsetY) * sngCellY + sngDeltaY

                                ' After a pivot, axial and diagonal steps need different handling
                                ' to keep the points in order along the line.
                                If blnTurn Then
                                    ' Axial step after a pivot: the node one eighth turn further
                                    ' on is checked. If it is below the level, the previous point
                                    ' is written and replaced by the crossing measured from that
                                    ' node along the turned direction.
                                    If intStepX * intStepY = 0 Then
                                        intTurnX = intStepX
                                        intTurnY = intStepY
                                        intTempX = intTurnX - intDirection * intTurnY
                                        intTempY = intTurnX * intDirection + intTurnY
                                        intTurnX = Math.Sign(intTempX)
                                        intTurnY = Math.Sign(intTempY)
                                        intCornerX = intX1 - intTurnX
                                        intCornerY = intY1 - intTurnY
                                        If sngZ(intCornerX, intCornerY) < sngLevel Then
                                            Call AddPointToContourLine(dblPrevX, dblPrevY, dblXOrigin, dblYOrigin, intPoints, dblCoords, intPointsMax, nLevel, intLine, xmlDoc)
                                            sngDistance = Distance(sngLevel, intCornerX, intCornerY, intTurnX, intTurnY, sngZ)
                                            dblOffsetX = sngDistance * intTurnX
                                            dblOffsetY = sngDistance * intTurnY
                                            dblPrevX = (intCornerX - 1 + dblOffsetX) * sngCellX + sngDeltaX
                                            dblPrevY = (intCornerY - 1 + dblOffsetY) * sngCellY + sngDeltaY
                                        End If
                                    ElseIf sngDistance > 0.5 Then
                                        ' Diagonal step with the crossing past the cell centre:
                                        ' the previous and current points swap places before the
                                        ' previous one is written.
                                        dblSwap = dblPrevX
                                        dblPrevX = dblX
                                        dblX = dblSwap
                                        dblSwap = dblPrevY
                                        dblPrevY = dblY
                                        dblY = dblSwap
                                    End If
                                End If

                                ' The first crossing opens a new point list; later crossings write
                                ' the point held over from the previous pass.
                                If blnFirst Then
                                    blnFirst = False
                                    intPoints = 0
                                    Call AddPointToContourLine(dblX, dblY, dblXOrigin, dblYOrigin, intPoints, dblCoords, intPointsMax, nLevel, intLine, xmlDoc)
                                Else
                                    Call AddPointToContourLine(dblPrevX, dblPrevY, dblXOrigin, dblYOrigin, intPoints, dblCoords, intPointsMax, nLevel, intLine, xmlDoc)
                                    ' Reaching the start edge again with the same endpoints means
                                    ' the line has closed. The crossing is written, the polygon
                                    ' emitted and the scan resumes with the next column.
                                    If intX0 = intStartX0 And intY0 = intStartY0 And intX1 = intStartX1 And intY1 = intStartY1 Then
                                        'back at the start so close the line
                                        Call AddPointToContourLine(dblX, dblY, dblXOrigin, dblYOrigin, intPoints, dblCoords, intPointsMax, nLevel, intLine, xmlDoc)
                                        Call AddLine(xmlDoc, nLevel, intPoints, dblCoords, intLine)
                                        GoTo NextColumn
                                    End If
                                End If

                                ' Held over and written one pass later, so a pivot can still
                                ' insert or reorder a point before it.
                                dblPrevX = dblX
                                dblPrevY = dblY

                                'rotate to next grid point
                                intTempX = intStepX - intDirection * intStepY
                                ' One eighth turn around endpoint 0: anticlockwise in index space
                                ' when intDirection is 1 and clockwise when -1. For example (1,0)
                                ' becomes (1,1), then (0,1).
                                intTempY = intStepX * intDirection + intStepY
                                intStepX = Math.Sign(intTempX)
                                intStepY = Math.Sign(intTempY)
                                ' The probe's next node; off-grid indices are handled before any
                                ' sngZ lookup.
                                intX1 = intX0 + intStepX
                                intY1 = intY0 + intStepY

                                ' The probe has left the grid.
                                If intMinX > intX1 Or intX1 > intMaxX Or intMinY > intY1 Or intY1 > intMaxY Then
                                    'line runs off the grid
                                    If Not ContourClosed Then Exit Do

                                    'follow the grid edge to close the polygon
                                    intTempX = intStepX + intDirection * intStepY
                                    ' Inverse of the eighth turn, returning to the previous step
                                    ' so endpoint 1 is again the on-grid node at or above the
                                    ' level.
                                    intTempY = -1 * intStepX * intDirection + intStepY
                                    intStepX = Math.Sign(intTempX)
                                    intStepY = Math.Sign(intTempY)
                                    intX1 = intX0 + intStepX
                                    intY1 = intY0 + intStepY
                                    ' The pending crossing is written before the walk along the
                                    ' border begins.
                                    Call AddPointToContourLine(dblPrevX, dblPrevY, dblXOrigin, dblYOrigin, intPoints, dblCoords, intPointsMax, nLevel, intLine, xmlDoc)
                                    dblPrevX = dblX
                                    dblPrevY = dblY

                                    If intStepY = 0 Then
                                        If intY0 = intRow Then
                                            blnUsed(Math.Max(intX1, intX0)) = True
                                        ElseIf intY0 > intRow Then
                                            ' When the stub list is full, tracing stops here and
                                            ' the scan goes to the next column without emitting
                                            ' this line.
                                            If intStubs + 1 > intStubThreshold Then GoTo NextColumn
                                            intStubs = intStubs + 1
                                            intStubX(intStubs) = Math.Max(intX0, intX1)
                                            intStubY(intStubs) = intY0
                                        End If
                                    End If

                                    ' Endpoints swap so endpoint 0 is the on-grid node at or above
                                    ' the level and the step points along the border away from the
                                    ' low node.
                                    intTempX = intX0
                                    intTempY = intY0
                                    intX0 = intX1
                                    intY0 = intY1
                                    intX1 = intTempX
                                    intY1 = intTempY
                                    intStepX = intX0 - intX1
                                    intStepY = intY0 - intY1

                                    ' Walks the border through nodes at or above the level,
                                    ' writing each node itself as a vertex, until a node below the
                                    ' level is reached.
                                    Do While sngZ(intX0, intY0) >= sngLevel
                                        intTempX = intX0 + intStepX
                                        intTempY = intY0 + intStepY
                                        ' The next node along the border would leave the grid.
                                        If intTempX < intMinX Or intTempX > intMaxX Or intTempY < intMinY Or intTempY > intMaxY Then
                                            'turn the corner of the grid
                                            intCornerX = intStepY
                                            ' Quarter turn (x, y) → (y, -x), so the walk follows
                                            ' the grid's corner.
                                            intStepY = -1 * intStepX
                                            intStepX = intCornerX
                                            intTempX = intX0 + intStepX
                                            intTempY = intY0 + intStepY
                                        End If
                                        ' Border vertices sit exactly on nodes: no interpolation
                                        ' offset is added.
                                        dblX = (intX0 - 1) * sngCellX + sngDeltaX
                                        dblY = (intY0 - 1) * sngCellY + sngDeltaY
                                        Call AddPointToContourLine(dblX, dblY, dblXOrigin, dblYOrigin, intPoints, dblCoords, intPointsMax, nLevel, intLine, xmlDoc)
                                        dblPrevX = dblX
                                        dblPrevY = dblY
                                        intX1 = intX0
                                        intY1 = intY0
                                        intX0 = intTempX
                                        intY0 = intTempY
                                    Loop

                                    ' Endpoint 0 is now below the level and endpoint 1 the last
                                    ' node at or above it, restoring the invariant before Distance
                                    ' is called.
                                    intStepX = intX1 - intX0
                                    intStepY = intY1 - intY0
                                    ' Where the level re-enters the grid along the border.
                                    sngDistance = Distance(sngLevel, intX0, intY0, intStepX, intStepY, sngZ)
                                    dblOffsetX = sngDistance * intStepX
                                    dblOffsetY = sngDistance * intStepY
                                    dblX = (intX0 - 1 + dblOffsetX) * sngCellX + sngDeltaX
                                    dblY = (intY0 - 1 + dblOffsetY) * sngCellY + sngDeltaY
                                    Call AddPointToContourLine(dblX, dblY, dblXOrigin, dblYOrigin, intPoints, dblCoords, intPointsMax, nLevel, intLine, xmlDoc)
                                    ' The border walk ended on the start edge, so the polygon
                                    ' closes here.
                                    If intX0 = intStartX0 And intY0 = intStartY0 And intX1 = intStartX1 And intY1 = intStartY1 Then
                                        Call AddLine(xmlDoc, nLevel, intPoints, dblCoords, intLine)
                                        GoTo NextColumn
                                    End If
                                    ' Tracing resumes inside the grid from the re-entry edge.
                                    intStepX = intX1 - intX0
                                    intStepY = intY1 - intY0
                                    dblPrevX = dblX
                                    dblPrevY = dblY
                                End If

                                ' If the probed node is also below the level, it becomes the new
                                ' pivot; otherwise the next pass finds the crossing on the rotated
                                ' edge.
                                If sngZ(intX1, intY1) < sngLevel Then
                                    blnTurn = True
                                Else
                                    blnTurn = False
                                End If

                                If blnTurn Then
                                    ' The pivot moves to the low node; the step is reversed and
                                    ' given one eighth turn so endpoint 1 is the next node to
                                    ' probe from there.
                                    intX0 = intX1
                                    intY0 = intY1
                                    intStepX = 0 - intStepX
                                    intStepY = 0 - intStepY
                                    intTempX = intStepX - intDirection * intStepY
                                    intTempY = intStepX * intDirection + intStepY
                                    intStepX = Math.Sign(intTempX)
                                    intStepY = Math.Sign(intTempY)
                                    intX1 = intX0 + intStepX
                                    intY1 = intY0 + intStepY
                                End If

                                'mark crossings of later rows so they are not started again
                                If intStepY = 0 Then
                                    ' A horizontal edge crossed on the current row is marked
                                    ' directly; one on a later row becomes a stub; rows already
                                    ' scanned are ignored.
                                    If intY0 = intRow Then
                                        blnUsed(Math.Max(intX0, intX1)) = True
                                    ElseIf intY0 > intRow Then
                                        If intStubs + 1 > intStubThreshold Then GoTo NextColumn
                                        intStubs = intStubs + 1
                                        intStubX(intStubs) = Math.Max(intX0, intX1)
                                        intStubY(intStubs) = intY0
                                    End If
                                End If
                            Loop

                            ' An open line (ContourClosed False) ends by writing its held-over
                            ' point and emitting a polygon for this direction.
                            Call AddPointToContourLine(dblPrevX, dblPrevY, dblXOrigin, dblYOrigin, intPoints, dblCoords, intPointsMax, nLevel, intLine, xmlDoc)
                            ' Each direction of an open line becomes its own Polygon element.
                            Call AddLine(xmlDoc, nLevel, intPoints, dblCoords, intLine)
                        Next intDirection
                    End If
NextColumn:
                Next intColumn

                ' Between rows, marks are rebuilt from stubs for the next row only. Stubs for rows
                ' further ahead are compacted to the front of the arrays and kept.
                If intRow < intMaxY Then
                    'carry marked crossings over to the next row
                    For intPassX = 1 To intMaxX
                        ' Current-row marks no longer apply once the scan moves down a row.
                        blnUsed(intPassX) = False
                    Next intPassX
                    intKeep = 0
                    intNextRow = intRow + 1
                    ' Example: moving from row 4 to 5, a stub (7, 5) marks column 7 and a stub (3,
                    ' 8) is kept. A stub for a row already passed is dropped.
                    For intStub = 1 To intStubs
                        intStubColumn = intStubX(intStub)
                        intStubRow = intStubY(intStub)
                        If intStubRow = intNextRow Then
                            blnUsed(intStubColumn) = True
                        ElseIf intStubRow > intNextRow Then
                            intKeep = intKeep + 1
                            intStubX(intKeep) = intStubColumn
                            intStubY(intKeep) = intStubRow
                        End If
                    Next intStub
                    ' The kept stubs become the new list length.
                    intStubs = intKeep
                End If
            Next intRow
        Next intLevel

        ' The bounds in ContourXMin to ContourYMax now cover every written vertex.
        Return xmlDoc

    End Function

    ''' <summary>
    ''' Appends a child element with text content to the given node. doc supplies the element so it
    ''' belongs to the same document.
    ''' </summary>
    Private Sub CreateElement(ByRef doc As Xml.XmlDocument, ByRef node As Xml.XmlNode, _
            ByVal strName As String, ByVal strValue As String)

        Dim nElement As Xml.XmlNode

        ' vbNullString as namespace creates the element without a namespace.
        nElement = doc.CreateNode(Xml.XmlNodeType.Element, strName, vbNullString)
        nElement.InnerText = strValue

        'add element
        node.AppendChild(nElement)

    End Sub

    ''' <summary>
    ''' Writes the buffered points as one Polygon under the level. Points go in reverse of the order
    ''' they were traced, formatted with a period decimal separator, followed by the level's
    ''' elevation. The contour bounds are widened as it goes. intPoints is left unchanged; callers
    ''' reset or reuse the buffer.
    ''' </summary>
    Private Sub AddLine(ByRef doc As Xml.XmlDocument, ByRef nLevel As Xml.XmlNode, _
            ByRef intPoints As Integer, ByRef dblCoords(,) As Double, _
            ByRef intLine As Integer)

        Dim nCoordinates As Xml.XmlNode
        Dim intPoint As Integer
        Dim strCoordinates As String

        ' intLine passes by reference, so the caller's per-level count rises with each polygon.
        intLine = intLine + 1

        'create node for new polygon
        nCoordinates = doc.CreateNode(Xml.XmlNodeType.Element, "Polygon", vbNullString)
        ' The Polygon is attached before its coordinates are filled in.
        nLevel.AppendChild(nCoordinates)

        'create coordinates child node
        For intPoint = intPoints To 1 Step -1
            'format coordinates for export with level elevation, with a point as the decimal separator
            strCoordinates = strCoordinates + CSng(dblCoords(1, intPoint)).ToString(CultureInfo.InvariantCulture) + "," + CSng(dblCoords(2, intPoint)).ToString(CultureInfo.InvariantCulture) + "," + m_sngElevation.ToString(CultureInfo.InvariantCulture) + " "
            ' Bounds use the full-precision coordinates, not the Single values written to the XML.
            ContourXMin = Math.Min(ContourXMin, dblCoords(1, intPoint))
            ContourXMax = Math.Max(ContourXMax, dblCoords(1, intPoint))
            ContourYMin = Math.Min(ContourYMin, dblCoords(2, intPoint))
            ContourYMax = Math.Max(ContourYMax, dblCoords(2, intPoint))
        Next intPoint

        ' Trim removes the trailing space left by the last triple.
        Call CreateElement(doc, nCoordinates, "coordinates", strCoordinates.Trim)

    End Sub

    ''' <summary>
    ''' Fraction of the way from node (intX1, intY1) toward its neighbour in the given direction
    ''' where sngLevel is reached. The first node must be below the level and the second at or above
    ''' it. Along a cell diagonal the cell-centre average acts as an extra midpoint sample.
    ''' </summary>
    Private Function Distance(ByVal sngLevel As Single, _
            ByVal intX1 As Integer, ByVal intY1 As Integer, _
            ByVal intXDirection As Integer, ByVal intYDirection As Integer, _
            ByVal sngZValues(,) As Single) As Single

        ' Direction components are -1, 0 or 1, so the second node is an edge or diagonal
        ' neighbour.
        Dim intX2 As Integer = intX1 + intXDirection
        Dim intY2 As Integer = intY1 + intYDirection
        Dim sngCentre As Single

        ' Axial step: plain linear interpolation. For example, 10 to 20 with level 14 gives 0.4;
        ' with the first value below the level the result lies in (0, 1].
        If intXDirection * intYDirection = 0 Then
            'along a cell edge
            Distance = (sngLevel - sngZValues(intX1, intY1)) / (sngZValues(intX2, intY2) - sngZValues(intX1, intY1))
        Else
            'along a cell diagonal through the cell centre
            sngCentre = (sngZValues(intX1, intY1) + sngZValues(intX1, intY2) + sngZValues(intX2, intY2) + sngZValues(intX2, intY1)) * 0.25
            ' Centre at or above the level: the crossing lies in the first half of the diagonal.
            ' For example, corner 0, sides 10 and 10, far corner 20 give centre 10, and level 5
            ' gives 0.25.
            If sngCentre >= sngLevel Then
                Distance = 0.5 * (sngLevel - sngZValues(intX1, intY1)) / (sngCentre - sngZValues(intX1, intY1))
            Else
                ' Centre below the level: the crossing lies in the second half. With the same
                ' cell, level 15 gives 0.5 + 0.5 × 5/10 = 0.75.
                Distance = 0.5 + 0.5 * (sngLevel - sngCentre) / (sngZValues(intX2, intY2) - sngCentre)
            End If
        End If

    End Function

#End Region ' Contour Creation "

#Region " Level "

    ''' <summary>
    ''' Evenly spaced levels from the minimum to the maximum inclusive, returned 1-based with index
    ''' 0 left at 0.
    ''' </summary>
    Private Function CreateLevelValues(ByVal intLevels As Integer, _
            ByVal sngMinLevelValue As Single, _
            ByVal sngMaxLevelValue As Single) As Single()

        Dim intCount As Integer
        Dim sngLevels() As Single
        Dim sngIncrement As Single

        ' Upper bound intLevels gives slots 0..intLevels; only 1..intLevels are filled.
        ReDim sngLevels(intLevels)

        'create linear range of values; a single level takes the minimum
        If intLevels > 1 Then sngIncrement = (sngMaxLevelValue - sngMinLevelValue) / (intLevels - 1)
        ' For example, 6 levels from 15 to 100 give steps of 17. With one level the increment
        ' stays 0, so the single level is the minimum.
        For intCount = 1 To intLevels
            sngLevels(intCount) = sngMinLevelValue + (intCount - 1) * sngIncrement
        Next intCount

        'return values
        CreateLevelValues = sngLevels

    End Function

    ''' <summary>
    ''' Interpolates each RGB channel from ContourColorMin to ContourColorMax across the levels,
    ''' returned 1-based. Alpha comes out opaque; the end colours' alpha values are not used.
    ''' </summary>
    Private Function CreateLevelColors(ByVal intLevels As Integer) As Color()

        Dim clrColors() As Color
        Dim intMatrix(,) As Integer
        Dim intStep() As Integer
        Dim intIndex As Integer
        Dim intLevel As Integer

        ' Matrix rows are R, G, B; column 1 is the start colour and column 2 the end colour.
        ReDim intMatrix(3, 2)
        ReDim intStep(3)
        ReDim clrColors(intLevels)
        intMatrix(1, 1) = ContourColorMin.R
        intMatrix(2, 1) = ContourColorMin.G
        intMatrix(3, 1) = ContourColorMin.B
        intMatrix(1, 2) = ContourColorMax.R
        intMatrix(2, 2) = ContourColorMax.G
        intMatrix(3, 2) = ContourColorMax.B

        'fill array with max range
        If intLevels = 1 Then
            ' With one level there is no step to divide by, so the start colour is used alone.
            clrColors(1) = ContourColorMin
        Else
            For intLevel = 1 To intLevels
                For intIndex = 1 To 3
                    ' CInt rounds to the nearest integer, ties to even. Yellow to red over 6
                    ' levels keeps R 255 and B 0, with G stepping 255, 204, 153, 102, 51, 0.
                    intStep(intIndex) = CInt( _
                        intMatrix(intIndex, 1) + _
                        (intLevel - 1) * ( _
                        (intMatrix(intIndex, 2) - intMatrix(intIndex, 1)) / _
                        (intLevels - 1)))
                Next intIndex
                ' The three-argument FromArgb yields a fully opaque colour, which is why ToArgb in
                ' ContourGrid gives negative numbers.
                clrColors(intLevel) = Color.FromArgb(intStep(1), intStep(2), intStep(3))
            Next intLevel
        End If

        'return colors
        CreateLevelColors = clrColors

    End Function

#End Region ' Level Construction

    ''' <summary>
    ''' Appends one vertex, converted to data coordinates, to the line buffer. When the buffer
    ''' reaches intVerticesMax it is emitted through AddLine and restarted. intLine is passed by
    ''' value here, so the count AddLine raises during such a flush does not reach the caller.
    ''' </summary>
    Private Sub AddPointToContourLine(ByVal dblX As Double, ByVal dblY As Double, _
            ByVal dblXOrigin As Double, ByVal dblYOrigin As Double, _
            ByRef intPoints As Integer, ByRef dblCoords(,) As Double, _
            ByVal intVerticesMax As Integer, _
            ByRef nLevel As Xml.XmlNode, ByVal intLine As Integer, _
            ByRef doc As Xml.XmlDocument)

        ' intPoints is the index of the last stored vertex, so the buffer is 1-based.
        intPoints = intPoints + 1
        dblCoords(1, intPoints) = dblXOrigin + dblX
        dblCoords(2, intPoints) = dblYOrigin + dblY

        ' With the default of 10000, the 10000th vertex triggers the flush.
        If intPoints >= intVerticesMax Then
            'limit points
            Call AddLine(doc, nLevel, intPoints, dblCoords, intLine)
            ' The last vertex becomes the first of the next buffer, so consecutive pieces of a
            ' long line join without a gap.
            dblCoords(1, 1) = dblCoords(1, intPoints)
            dblCoords(2, 1) = dblCoords(2, intPoints)
            intPoints = 1
        End If

    End Sub


#End Region ' Methods "

End Class
