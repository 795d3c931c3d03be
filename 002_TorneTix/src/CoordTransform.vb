Option Strict On

Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' A simple utility that automatically handles the various ways that one coordinate system (with or without scaling) can be transformed to another.
''' </summary>
Public Class CoordTransform
	''' <summary>
	''' A common delegate for doing a coordinate transformation on a list of 3D point to replace the existing location with the new location
	''' </summary>
	''' <param name="PntLst">A list of existing 3d points that will be changed based on the derived transformation parameters</param>
	Public Delegate Sub ProjTran(ByRef PntLst As List(Of Point3d)) ''This is the correct way of using a delegate with an input parameter that is passed by reference; this is OOP

	''Entry system A
	Private _Point1A As Point3d = New Point3d
	Private _Point2A As Point3d = New Point3d
	Private _Point3A As Point3d = New Point3d
	''Entry system B
	Private _Point1B As Point3d = New Point3d
	Private _Point2B As Point3d = New Point3d
	Private _Point3B As Point3d = New Point3d

	''First point
	''' <summary>
	''' The first point in the source coordinate system
	''' </summary>
	Public Property FirstPointSystemA() As Point3d
		Get
			Return _Point1A
		End Get
		Set(value As Point3d)
			_Point1A = value
		End Set
	End Property
	''Second point
	''' <summary>
	''' The second point in the source coordinate system
	''' </summary>
	Public Property SecondPointSystemA() As Point3d
		Get
			Return _Point2A
		End Get
		Set(value As Point3d)
			_Point2A = value
		End Set
	End Property
	''Third point
	''' <summary>
	''' The third point in the source coordinate system
	''' </summary>
	Public Property ThirdPointSystemA() As Point3d
		Get
			Return _Point3A
		End Get
		Set(value As Point3d)
			_Point3A = value
		End Set
	End Property

	''First point
	''' <summary>
	''' The first point in the target coordinate system
	''' </summary>
	Public Property FirstPointSystemB() As Point3d
		Get
			Return _Point1B
		End Get
		Set(value As Point3d)
			_Point1B = value
		End Set
	End Property
	''Second point
	''' <summary>
	''' The second point in the target coordinate system
	''' </summary>
	Public Property SecondPointSystemB() As Point3d
		Get
			Return _Point2B
		End Get
		Set(value As Point3d)
			_Point2B = value
		End Set
	End Property
	''Third point
	''' <summary>
	''' The third point in the target coordinate system
	''' </summary>
	Public Property ThirdPointSystemB() As Point3d
		Get
			Return _Point3B
		End Get
		Set(value As Point3d)
			_Point3B = value
		End Set
	End Property

	Private _TrnTyp As Integer
	''' <param name="TrnTyp">
	''' 1: Six-Parameter Transformation - T1, T2, T3, R1, R2, R3
	''' 2: Seven-Parameter Transformation - T1, T2, T3, W (NOTE: w depends on which axis is, say, pointing into or out of the page as does R1, R2, R3))
	''' 3: Two-Parameter Transformation - Tz, Rz
	''' </param>
	Public Sub Interpolate(ByVal TrnTyp As Integer)
		''Alias appropriate input parameters here
		_TrnTyp = TrnTyp  ''Bind the TrnTyp parameter to a class property so it can be seen by both Interpolate and Transform 

		Dim LinSys(,) As Double
		''Set up the system of linear equations to determine the unknown quantities
		''Use variable names from Petrie, Kennie
		''Declare, initialize and default load the system of linear equations
		''Each of the nine rows represent one of the = sign conditional equations; columns really represent transform, rotate, scale as coefficients
		''Column 9/10/11/12 represent the known offsets
		Select Case TrnTyp
			Case 1
				' Columns 9 to 11 are never filled and stay zero. The solver always takes the
				' last column (12) as the constants, so the unknowns are columns 0 to 8 in the
				' order T1, T2, T3, R1, R2, R3, S1, S2, S3 that the SolSet indices below rely
				' on.
				ReDim LinSys(8, 12) ''TrnTyp 1 has thirteen columns (includes, in reality, except as in 2 and 3, a column of constants for the known offsets)
				' Each group of three rows is the linear model for one point pair. The
				' rotation coefficients are the point coordinates themselves, so rotations
				' come out in the small-angle form (radians) that Transform applies, not as
				' exact rotation angles.
				LinSys(0, 0) = 1 : LinSys(0, 4) = _Point1A.Z : LinSys(0, 5) = -_Point1A.Y : LinSys(0, 6) = _Point1A.X : LinSys(0, 12) = _Point1B.X
				LinSys(1, 1) = 1 : LinSys(1, 3) = -_Point1A.Z : LinSys(1, 5) = _Point1A.X : LinSys(1, 7) = _Point1A.Y : LinSys(1, 12) = _Point1B.Y
				LinSys(2, 2) = 1 : LinSys(2, 3) = _Point1A.Y : LinSys(2, 4) = -_Point1A.X : LinSys(2, 8) = _Point1A.Z : LinSys(2, 12) = _Point1B.Z
				LinSys(3, 0) = 1 : LinSys(3, 4) = _Point2A.Z : LinSys(3, 5) = -_Point2A.Y : LinSys(3, 6) = _Point2A.X : LinSys(3, 12) = _Point2B.X
				LinSys(4, 1) = 1 : LinSys(4, 3) = -_Point2A.Z : LinSys(4, 5) = _Point2A.X : LinSys(4, 7) = _Point2A.Y : LinSys(4, 12) = _Point2B.Y
				LinSys(5, 2) = 1 : LinSys(5, 3) = _Point2A.Y : LinSys(5, 4) = -_Point2A.X : LinSys(5, 8) = _Point2A.Z : LinSys(5, 12) = _Point2B.Z
				LinSys(6, 0) = 1 : LinSys(6, 4) = _Point3A.Z : LinSys(6, 5) = -_Point3A.Y : LinSys(6, 6) = _Point3A.X : LinSys(6, 12) = _Point3B.X
				LinSys(7, 1) = 1 : LinSys(7, 3) = -_Point3A.Z : LinSys(7, 5) = _Point3A.X : LinSys(7, 7) = _Point3A.Y : LinSys(7, 12) = _Point3B.Y
				LinSys(8, 2) = 1 : LinSys(8, 3) = _Point3A.Y : LinSys(8, 4) = -_Point3A.X : LinSys(8, 8) = _Point3A.Z : LinSys(8, 12) = _Point3B.Z

				''Use linear algebra-based approach to solve for the six parameters in Petrie and Kennie's First/Second System in Prompt 
				''Use Gaussian-Jordon on the LinSys to solve the system of linear equations which is returned to the SolSet array
				Dim SolSet As Double() = SolveLinearSystem(LinSys)

				''Now that we have six transformation parameters and three scale factors, the model can be used as a projection 
				_TrnValX = SolSet(0)
				_TrnValY = SolSet(1)
				_TrnValZ = SolSet(2)
				_RotAngX = SolSet(3)
				_RotAngY = SolSet(4)
				_RotAngZ = SolSet(5)
				' Columns 6 to 8 solve for the full multiplier on each axis, so one is
				' subtracted to store only the increment, and Transform adds the one back.
				' Example: if every B point is twice its A point, SolSet(6) is 2, _SclFacX
				' becomes 1 and Transform multiplies by 1 + 1 = 2.
				_SclFacX = SolSet(6) - 1
				_SclFacY = SolSet(7) - 1
				_SclFacZ = SolSet(8) - 1

			Case 2
				''This is for datasets where only one scale factor is computed (scale factors for all three axes are identical)
				ReDim LinSys(8, 10) ''TrnTyp 2 has eleven columns (includes, in reality, except as in 2 and 3, a column of constants for the known offsets)
				LinSys(0, 0) = 1 : LinSys(0, 4) = _Point1A.Z : LinSys(0, 5) = -_Point1A.Y : LinSys(0, 6) = _Point1A.X : LinSys(0, 10) = _Point1B.X
				LinSys(1, 1) = 1 : LinSys(1, 3) = -_Point1A.Z : LinSys(1, 5) = _Point1A.X : LinSys(1, 6) = _Point1A.Y : LinSys(1, 10) = _Point1B.Y
				LinSys(2, 2) = 1 : LinSys(2, 3) = _Point1A.Y : LinSys(2, 4) = -_Point1A.X : LinSys(2, 6) = _Point1A.Z : LinSys(2, 10) = _Point1B.Z
				LinSys(3, 0) = 1 : LinSys(3, 4) = _Point2A.Z : LinSys(3, 5) = -_Point2A.Y : LinSys(3, 6) = _Point2A.X : LinSys(3, 10) = _Point2B.X
				LinSys(4, 1) = 1 : LinSys(4, 3) = -_Point2A.Z : LinSys(4, 5) = _Point2A.X : LinSys(4, 6) = _Point2A.Y : LinSys(4, 10) = _Point2B.Y
				LinSys(5, 2) = 1 : LinSys(5, 3) = _Point2A.Y : LinSys(5, 4) = -_Point2A.X : LinSys(5, 6) = _Point2A.Z : LinSys(5, 10) = _Point2B.Z
				LinSys(6, 0) = 1 : LinSys(6, 4) = _Point3A.Z : LinSys(6, 5) = -_Point3A.Y : LinSys(6, 6) = _Point3A.X : LinSys(6, 10) = _Point3B.X
				LinSys(7, 1) = 1 : LinSys(7, 3) = -_Point3A.Z : LinSys(7, 5) = _Point3A.X : LinSys(7, 6) = _Point3A.Y : LinSys(7, 10) = _Point3B.Y
				LinSys(8, 2) = 1 : LinSys(8, 3) = _Point3A.Y : LinSys(8, 4) = -_Point3A.X : LinSys(8, 6) = _Point3A.Z : LinSys(8, 10) = _Point3B.Z
				Dim SolSet As Double() = SolveLinearSystem(LinSys)

				''Now that we have six transformation parameters and one scale factor, the model can be used as a projection
				_TrnValX = SolSet(0) : _TrnValY = SolSet(1) : _TrnValZ = SolSet(2)
				_RotAngX = SolSet(3) : _RotAngY = SolSet(4) : _RotAngZ = SolSet(5)
				' Transform for type 2 reads _SclFacA, not the per-axis copies, so later
				' changes through ScaleX, ScaleY or ScaleZ have no effect on type 2 results.
				_SclFacA = SolSet(6) - 1 : _SclFacX = _SclFacA : _SclFacY = _SclFacA : _SclFacZ = _SclFacA ''For a Seven-Parameter Transformation (sometimes called a Similarity Transform), determine only one scale factor; set all three axes to that same factor

			Case 3
				ReDim LinSys(8, 9) ''TrnTyp 3 has ten columns (includes a column of constants for the known offsets)
				' The A coordinate is moved to the right-hand side (B minus A), which fixes
				' the scale at exactly 1. Columns 6 to 8 stay zero and only six unknowns are
				' solved. Example: A (10, 0, 0) to B (12, 0, 0) puts 2 in the constants column
				' of the first row.
				LinSys(0, 0) = 1 : LinSys(0, 4) = _Point1A.Z : LinSys(0, 5) = -_Point1A.Y : LinSys(0, 9) = _Point1B.X - _Point1A.X
				LinSys(1, 1) = 1 : LinSys(1, 3) = -_Point1A.Z : LinSys(1, 5) = _Point1A.X : LinSys(1, 9) = _Point1B.Y - _Point1A.Y
				LinSys(2, 2) = 1 : LinSys(2, 3) = _Point1A.Y : LinSys(2, 4) = -_Point1A.X : LinSys(2, 9) = _Point1B.Z - _Point1A.Z
				LinSys(3, 0) = 1 : LinSys(3, 4) = _Point2A.Z : LinSys(3, 5) = -_Point2A.Y : LinSys(3, 9) = _Point2B.X - _Point2A.X
				LinSys(4, 1) = 1 : LinSys(4, 3) = -_Point2A.Z : LinSys(4, 5) = _Point2A.X : LinSys(4, 9) = _Point2B.Y - _Point2A.Y
				LinSys(5, 2) = 1 : LinSys(5, 3) = _Point2A.Y : LinSys(5, 4) = -_Point2A.X : LinSys(5, 9) = _Point2B.Z - _Point2A.Z
				LinSys(6, 0) = 1 : LinSys(6, 4) = _Point3A.Z : LinSys(6, 5) = -_Point3A.Y : LinSys(6, 9) = _Point3B.X - _Point3A.X
				LinSys(7, 1) = 1 : LinSys(7, 3) = -_Point3A.Z : LinSys(7, 5) = _Point3A.X : LinSys(7, 9) = _Point3B.Y - _Point3A.Y
				LinSys(8, 2) = 1 : LinSys(8, 3) = _Point3A.Y : LinSys(8, 4) = -_Point3A.X : LinSys(8, 9) = _Point3B.Z - _Point3A.Z
				Dim SolSet As Double() = SolveLinearSystem(LinSys)
				' Transform for type 3 never reads these fields, so they only affect what
				' ScaleX, ScaleY and ScaleZ report. Here they read 1, whereas types 1 and 2
				' store the scale minus one (0 for no change).
				_SclFacX = 1 : _SclFacY = 1 : _SclFacZ = 1
				_TrnValX = SolSet(0) : _TrnValY = SolSet(1) : _TrnValZ = SolSet(2)
				_RotAngX = SolSet(3) : _RotAngY = SolSet(4) : _RotAngZ = SolSet(5)
		End Select
	End Sub

#Region "Rotational Offsets Properties"
	''The symbols Theta x, Thetay, and Thetaz (or capitol Greek letters omega, phi, and kappa) define the three angles through which the X, Y, and Z axis of the SPOC local coordinate system are rotated about the the respective axis from the local system to the global system.
	''Theta z is always associated with the heading direction and theta y with the elevation angle of the directional angle.
	''Theta y and theta y have values near zero since the rotation between local and global systems about these axis are minimal
	''For instance, near vertical axis (as in airbourne or marine vehicles) fish, the X and Y axis rotations with respect to the Z axis, are near zero.
	''Imagine the local X and Y axis reaching out the vertical by the same small amount as the rotation about the vertical leaves them a bit off the vertical.
	Private _RotAngX As Double, _RotAngY As Double, _RotAngZ As Double ''Rotation of X, Y, Z axis with respect to new location
	''Make these read-write and expose existing variables 
	''' <summary>
	''' The X, Y, Z rotational offsets between the source and target coordinate systems
	''' </summary>
	''' <value>The rotational value to be accepted for the X coordinate</value>
	''' <remarks>The symbols Theta x, Thetay, and Thetaz (or capitol Greek letters omega, phi, and kappa) define the three angles through which the X, Y, and Z axis of the SPOC local coordinate system are rotated about the the respective axis from the local system to the global system.
	'''Theta z is always associated with the heading direction and theta y with the elevation angle of the directional angle.
	'''Theta y and theta y have values near zero since the rotation between local and global systems about these axis are minimal
	'''For instance, near vertical axis (as in airbourne or marine vehicles) fish, the X and Y axis rotations with respect to the Z axis, are near zero.
	'''Imagine the local X and Y axis reaching out the vertical by the same small amount as the rotation about the vertical leaves them a bit off the vertical.</remarks>
	Public Property RotationX() As Double
		Get
			Return _RotAngX
		End Get
		Set(value As Double)
			_RotAngX = value
		End Set
	End Property

	Public Property RotationY() As Double
		Get
			Return _RotAngY
		End Get
		Set(value As Double)
			_RotAngY = value
		End Set
	End Property

	Public Property RotationZ() As Double
		Get
			Return _RotAngZ
		End Get
		Set(value As Double)
			_RotAngZ = value
		End Set
	End Property
#End Region

#Region "Scale Properties"
	''These variables determine a scale factor for each axis.  
	''We will most likely get a theta for heading but not the other two lateral axis.  
	''It probably is best to assume that theta x and y axis are 0 and know that a perfect rotation about the vertical cannot cause translation of a point placed at the cener of rotation matrix (coincident or co-located with the Cartesian axis origin location).  
	''However, having said the above, once we get the transformatin and scale matrix, we can "move back" from the local coordinate systems to global coordinate system to check the work for rotation and scale more clearly as in such a move there is no translation (or movement or our central reference point).
	Private _SclFacA As Double
	Private _SclFacX As Double, _SclFacY As Double, _SclFacZ As Double
	''Make these read-write an expose existing private variables
	''' <summary>
	''' The X dimension scaling factor
	''' </summary>
	''' <value>The scale to be applied to the X coordinate when the transformed point is built</value>
	Public Property ScaleX() As Double
		Get
			Return _SclFacX
		End Get
		Set(value As Double)
			_SclFacX = value
		End Set
	End Property

	''' <summary>
	''' The Y dimension scaling factor
	''' </summary>
	''' <value>The scale to be applied to the Y coordinate when the transformed point is built</value>
	Public Property ScaleY() As Double
		Get
			Return _SclFacY
		End Get
		Set(value As Double)
			_SclFacY = value
		End Set
	End Property

	''' <summary>
	''' The Z dimension scaling factor
	''' </summary>
	''' <value>The scale to be applied to the Z coordinate when the transformed point is built</value>
	Public Property ScaleZ() As Double
		Get
			Return _SclFacZ
		End Get
		Set(value As Double)
			_SclFacZ = value
		End Set
	End Property
#End Region

	Private _NumRow As Integer, _NumCol As Integer, _MatDat(,) As Double ''Declares and allocates space for the data
	''' <summary>
	''' Pivots at or below 1e-8 in absolute value are treated as zero. When the points leave the
	''' system singular, no exception is raised. For example, type 1 with all three A points at
	''' Z = 0 leaves column 8 all zero. The unknowns whose pivot was zeroed come back as the
	''' undivided value left in the constants column.
	''' </summary>
	Private Const _PrcVal As Double = 0.00000001 ''parameterized Precision value where machine-based values are considered zero 

	''' <summary>
	''' Solves a system of linear equations for its unknowns
	''' </summary>
	''' <param name="UseMat">the matrix containing the coefficient values of the unknown quantities, with the known values in the last column</param>
	''' <returns>The values found in the last column of the reduced matrix, one for each row</returns>
	''' <remarks>Obtains the transformation parameters from the system set up within Interpolate
	''' The form of SolveLinearSystem implements the Gauss-Jordan method for simutaneous solution of the system of 
	'''linear simultaneous equations or, in other words, the system of the unknown parameters and their relationship 
	'''to the values contained in the displaced/perturbed/orientation change compared to the reference location matrix
	'''Unknowns to be soved along the equal sign are accumulated and normalized in the matrix
	'''Also, beware that it may be possible for a solutuion not to be found depending on the simultaneous equations as specified</remarks>
	Private Function SolveLinearSystem(ByVal UseMat(,) As Double) As Double()
		_NumRow = UseMat.GetLength(0) : _NumCol = UseMat.GetLength(1)
		' The working copy keeps the caller's array unchanged. Because it is a class field,
		' calls on one instance must not overlap.
		ReDim _MatDat(UseMat.GetLength(0) - 1, UseMat.GetLength(1) - 1) ''Ensure that the working array has the same number of rows as the incoming array
		''Copy the inbound array into a working matrix array to ensure original is preserved from any changes here
		For Row As Integer = 0 To UseMat.GetLength(0) - 1
			For Col As Integer = 0 To UseMat.GetLength(1) - 1
				_MatDat(Row, Col) = UseMat(Row, Col)
			Next
		Next

		''Declare local variables that keep track of several temporary variables and track the row with greatest value, the "pivot value
		Dim MaxRow As Integer, TempVal1 As Double
		Dim TempVal As Double = 0 : Dim ColOutsd As Integer, RowInsd As Integer, ColInsd As Integer : Dim KeepRatio As Double
		' Forward elimination stops at the second-last row because the last row has nothing
		' below it to clear.
		For ColOutsd = 0 To _NumRow - 2 Step 1 ''Note, do NOT look for maximum /  minimum in the last column
			''Find the maximum/minimum value in the new column
			MaxRow = ColOutsd
			TempVal1 = Math.Abs(_MatDat(ColOutsd, ColOutsd)) '' init with the Col, Col element
			''Control the outside where at critical points will find a pivot value which is the largest within this column or a given row 
			For RowInsd = ColOutsd + 1 To _NumRow - 1 Step 1
				' The row with the largest absolute value in this column becomes the pivot,
				' which limits the growth of rounding error. Ties keep the upper row because
				' the comparison is strict.
				If Math.Abs(_MatDat(RowInsd, ColOutsd)) > TempVal1 Then
					TempVal1 = Math.Abs(_MatDat(RowInsd, ColOutsd))
					MaxRow = RowInsd
				End If
			Next

			''Swap row the ColOutsd row (to get the "consistent diagonal" and MaxRow (with a new largest or pivot value)
			If MaxRow <> ColOutsd Then
				TempVal = 0.0 ''Default the temporary value to be swapped
				' The whole row is swapped, including the constants column, so each equation
				' stays intact.
				For ColInsd = 0 To _NumCol - 1 Step 1
					TempVal = _MatDat(ColOutsd, ColInsd)
					_MatDat(ColOutsd, ColInsd) = _MatDat(MaxRow, ColInsd)
					_MatDat(MaxRow, ColInsd) = TempVal
				Next
			End If

			''Ok, now determine if we can divide it the Pivot value by this value
			''Test to see that the value in the position we want to convert to 0 is meaningful first
			If (Math.Abs(_MatDat(ColOutsd, ColOutsd)) > _PrcVal) Then
				''For all of the subsequent rows, divide by the pivot member and subtract the "new" pivot row from the rows below and keep track of old values are obtained at each step 
				For RowInsd = ColOutsd + 1 To _NumRow - 1 Step 1
					' Entries already at or below _PrcVal are treated as zero and skipped.
					If Math.Abs(_MatDat(RowInsd, ColOutsd)) > _PrcVal Then
						KeepRatio = _MatDat(RowInsd, ColOutsd) / _MatDat(ColOutsd, ColOutsd)
						For ColInsd = ColOutsd + 1 To _NumCol - 1 Step 1
							_MatDat(RowInsd, ColInsd) -= KeepRatio * _MatDat(ColOutsd, ColInsd)
						Next
					End If
					' The eliminated column is cleared directly instead of computed, which
					' also discards any small entry skipped above.
					_MatDat(RowInsd, ColOutsd) = 0.0
				Next
			Else
				''What is this pivot value is zero, only set that one value to zero
				_MatDat(ColOutsd, ColOutsd) = 0.0
			End If
		Next

		''Now that the triangularization of the matrix is complete begin the reverse sweep
		For Row As Integer = _NumRow - 1 To 1 Step -1 ''Go through each of the rows moving toward the first ROW (0)
			''Ensure that given row, that the element at row, row, is more stringently than _PrcVal greater than zero.
			If Math.Abs(_MatDat(Row, Row)) > _PrcVal Then
				''Only use the triangle of values and the last column; one, reduce none zero values by dividing then by reducing them by a product
				For RowTwo As Integer = Row - 1 To 0 Step -1 ''traversing the array by subtracting the same factors from rows above the row containing pivot specified by Row
					If Math.Abs(_MatDat(RowTwo, Row)) > _PrcVal Then
						TempVal = _MatDat(RowTwo, Row) / _MatDat(Row, Row)
						''The row containing the present pivot value (Row), needs to be subtracted from all of the preceding rows
						For ColThree As Integer = Row + 1 To _NumCol - 1 Step 1
							_MatDat(RowTwo, ColThree) -= TempVal * _MatDat(Row, ColThree)
						Next
					End If
					''Clear value
					_MatDat(RowTwo, Row) = 0.0
				Next
			End If
		Next

		''Scale everything by the pivot value
		For Row As Integer = 0 To _NumRow - 1 Step 1
			''Ensure that given Row:Row pivot that we are not going to attempt division by zero or by a value that is too small 
			If (Math.Abs(_MatDat(Row, Row)) > _PrcVal) Then
				' Starting right of the diagonal means the divisor is still read from the
				' pivot before it is reset to 1.
				For ColFour As Integer = Row + 1 To _NumCol - 1 Step 1
					_MatDat(Row, ColFour) /= _MatDat(Row, Row)
				Next
				_MatDat(Row, Row) = 1.0 ''Reestablish the one in the pivot row element
			End If
		Next

		''Post process solution and return the values
		Dim SolutionSet(_NumRow - 1) As Double
		''Assign the variable from the last column within the matrix
		For Row As Integer = 0 To _NumRow - 1 Step 1
			' Once each diagonal is 1, each row holds one unknown, so the solution is read
			' from the last column in row order.
			SolutionSet(Row) = _MatDat(Row, _NumCol - 1)
		Next
		Return SolutionSet
	End Function

	''' <summary>
	''' Perform a coordinate transformation on the single point parameter
	''' </summary>
	''' <param name="ChkPnt">The existing 3d point that will be changed based on the derived transformation parameters</param>
	Public Function Transform(ByVal ChkPnt As Point3d) As Point3d
		Dim X As Double = 0.0, Y As Double = 0.0, Z As Double = 0.0
		' Only types 1 to 3, stored by Interpolate, produce a transformed point. Before
		' Interpolate is called, or after it is called with any other value, the result is the
		' origin (0, 0, 0), even if the properties were set directly.
		Select Case _TrnTyp
			Case 1
				''Six-Parameter Transformation
				X = _TrnValX + (1 + _SclFacX) * ChkPnt.X - _RotAngZ * ChkPnt.Y + _RotAngY * ChkPnt.Z
				Y = _TrnValY + _RotAngZ * ChkPnt.X + (1 + _SclFacY) * ChkPnt.Y - _RotAngX * ChkPnt.Z
				Z = _TrnValZ - _RotAngY * ChkPnt.X + _RotAngX * ChkPnt.Y + (1 + _SclFacZ) * ChkPnt.Z
			Case 2
				''Seven-Parameter Transformation
				X = _TrnValX + (1 + _SclFacA) * ChkPnt.X - _RotAngZ * ChkPnt.Y + _RotAngY * ChkPnt.Z
				Y = _TrnValY + _RotAngZ * ChkPnt.X + (1 + _SclFacA) * ChkPnt.Y - _RotAngX * ChkPnt.Z
				Z = _TrnValZ - _RotAngY * ChkPnt.X + _RotAngX * ChkPnt.Y + (1 + _SclFacA) * ChkPnt.Z
			Case 3
				''Two-Parameter Transformation
				X = _TrnValX + ChkPnt.X - _RotAngZ * ChkPnt.Y + _RotAngY * ChkPnt.Z
				Y = _TrnValY + _RotAngZ * ChkPnt.X + ChkPnt.Y - _RotAngX * ChkPnt.Z
				Z = _TrnValZ - _RotAngY * ChkPnt.X + _RotAngX * ChkPnt.Y + ChkPnt.Z
		End Select
		Dim Result As New Point3d(X, Y, Z)
		Return Result
	End Function

	''' <summary>
	''' Perform a coordinate transformation on the list of 3d point to replace the existing location with the new location
	''' </summary>
	''' <param name="PntLst">A list of existing 3d points that will be changed based on the derived transformation parameters</param>
	''' <remarks>This is a straightforward way of using an input parameter that is passed by reference; this is procedural programming</remarks>
	Public Sub Transform(ByRef PntLst As List(Of Point3d))
		''So, the list will be updated with the translated point belonging to the same element
		For Pnt As Integer = 0 To PntLst.Count - 1 Step 1
			' Point3d is a structure, so the transformed value must be written back into the
			' list element. The list is changed in place, and an empty list is left as it is.
			PntLst(Pnt) = Me.Transform(PntLst(Pnt))
		Next
	End Sub

#Region "Translation Parameters"
	''' <summary>
	''' The X component translation in the Translate matrix
	''' </summary>
	''' <value>The X value to be accepted for the X component of the Translate Matrix</value>
	Public Property TranslationX() As Double
		Get
			Return _TrnValX
		End Get
		Set(value As Double)
			_TrnValX = value
		End Set
	End Property
	Private _TrnValX As Double

	''' <summary>
	''' The Y component translation in the Translate matrix
	''' </summary>
	''' <value>The Y value to be accepted for the Y component of the translation Matrix</value>
	Public Property TranslationY() As Double
		Get
			Return _TrnValY
		End Get
		Set(value As Double)
			_TrnValY = value
		End Set
	End Property
	Private _TrnValY As Double

	''' <summary>
	''' The Z component translation in the Translate matrix
	''' </summary>
	''' <value>The Z value to be accepted for the Z component of the translation Matrix</value>
	Public Property TranslationZ() As Double
		Get
			Return _TrnValZ
		End Get
		Set(value As Double)
			_TrnValZ = value
		End Set
	End Property
	Private _TrnValZ As Double
#End Region
End Class
