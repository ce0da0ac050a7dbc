' Computes object-snap intersection points between pairs of drawing entities, clears or tests the
' selection state of the active document, and forwards keyboard grip commands.
' IntersezionePerOSNAP picks a geometric method from two entity type codes. It hands segment and
' line-circle cases to the ThpCAD and fCAD routines, solves the circle-circle case itself, and
' reports failure through its Boolean result. ResetSelezione and SelezioneAttiva walk the same
' document collections: plan entities, topographic points, contours and section polylines.
' ResetSelezione clears flags and redraws only when something changed, while SelezioneAttiva
' returns at the first selected item. GripsDaTastiera dispatches on the class fields TipoGrips and
' MemIdSel.
Option Strict Off
Option Explicit On
Imports CubeOfficeAppCore
Imports CubePCLCoreInterop
Imports CubeNativeUtilsInterop
Imports CubeDoc
Imports CubeAMInterop
Partial Public Class rito
	Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

	''' <summary>
	''' Finds one intersection between entity ne (entINt, type code Tipo) and entity Snap_i (entAus,
	''' type code Tipo1). It writes the point to Snap_x/Snap_y/Snap_z and returns True, or returns
	''' False when there is no intersection or the type pair has no branch. Segment pairs use
	''' segment Snap_Sub_i of entAus and Sub_Snap of entINt. Circle pairs compute two candidates
	''' into ArrAus(2) and ArrAus(3) and keep the one nearer ArrAus(1), which the caller must fill
	''' beforehand.
	''' </summary>
	Public Function IntersezionePerOSNAP(ByRef Snap_x As Double, ByRef Snap_y As Double, ByRef Snap_z As Double, ByVal entGrafiche As CubeEntDisPianta, ByRef ArrAus() As CubeDoc.Types.co2d, ByVal Tipo As Short, ByVal Tipo1 As Short, ByVal Snap_i As Integer, ByVal Snap_Sub_i As Integer, ByVal Sub_Snap As Integer, ByVal ne As Integer) As Boolean
		
		'Funzione per calcolare le intersezioni notevoli
		Dim Xpc As Double
		Dim t_Intersect As Double
		Dim V1 As Double
		Dim V2 As Double
		Dim t_Int1 As Double
		Dim t_Int2 As Double
		Dim p_Int As Double
		Dim Az_Int As Double
		Dim Cord1 As Double
		Dim Cord2 As Double
		
		Dim ir As Short
		Dim ir1 As Short
		
		Dim entINt As CubeDoc.Types.Disegno
		Dim entAus As CubeDoc.Types.Disegno
		' Circles keep their centre in VertexCoords(1) and their radius in VertexCoords(2).x, as
		' the circle branches read them; two-vertex entities use VertexCoords(1) and (2) as
		' endpoints.
		entINt = entGrafiche.EntDisPiantaByIndex(ne)
		entAus = entGrafiche.EntDisPiantaByIndex(Snap_i)
		
		'intersezione line-line
		
		If (Tipo = 1 Or Tipo = 11) And (Tipo1 = 1 Or Tipo1 = 11) Then
            ' Type codes 1 and 11 are handled as two-vertex segments; Intersection3D writes its
            ' result straight into the ByRef snap outputs.
            Call ThpCAD.Intersection3D(entAus.VertexCoords(1).x, entAus.VertexCoords(1).y, entAus.VertexCoords(1).z, entAus.VertexCoords(2).x, entAus.VertexCoords(2).y, entAus.VertexCoords(2).z, entINt.VertexCoords(1).x, entINt.VertexCoords(1).y, entINt.VertexCoords(1).z, entINt.VertexCoords(2).x, entINt.VertexCoords(2).y, entINt.VertexCoords(2).z, Snap_x, Snap_y, Snap_z)
			' An x,y result of exactly (0,0) is the failure signal, so an intersection lying on
			' the origin is also reported as False; the same test recurs in every segment branch
			' below.
			If Snap_x = 0 And Snap_y = 0 Then
				IntersezionePerOSNAP = False
				Exit Function
			Else
				IntersezionePerOSNAP = True
			End If
			'intersezione line-circonferenza
		ElseIf (Tipo = 1 Or Tipo = 11) And (Tipo1 = 3 Or Tipo1 = 4) Then 
			' entINt is the line and entAus the circle here; the two crossing points come back in
			' ArrAus(2) and ArrAus(3), overwriting whatever the caller left there.
			Call fCAD.intersection_line_circle(entINt.VertexCoords(1).x, entINt.VertexCoords(1).y, entINt.VertexCoords(2).x, entINt.VertexCoords(2).y, entAus.VertexCoords(1).x, entAus.VertexCoords(1).y, entAus.VertexCoords(2).x, ArrAus(2).x, ArrAus(2).y, ArrAus(3).x, ArrAus(3).y)
            ' Only the first candidate is tested for the (0,0) failure signal.
            If ArrAus(2).x = 0.0# And ArrAus(2).y = 0.0# Then
                IntersezionePerOSNAP = False
                Exit Function
            End If
            ' V1 and V2 are the planar distances from the reference point ArrAus(1) to each
            ' candidate, and a tie keeps the first. Example: reference (0,0) with candidates (3,4)
            ' and (6,8) gives 5 and 10, so (3,4) is kept.
            V1 = System.Math.Sqrt(((ArrAus(2).x - ArrAus(1).x) ^ 2.0# + (ArrAus(2).y - ArrAus(1).y) ^ 2.0#))
            V2 = System.Math.Sqrt(((ArrAus(3).x - ArrAus(1).x) ^ 2.0# + (ArrAus(3).y - ArrAus(1).y) ^ 2.0#))
            If V1 <= V2 Then
                Snap_x = ArrAus(2).x
                Snap_y = ArrAus(2).y
            Else
                Snap_x = ArrAus(3).x
                Snap_y = ArrAus(3).y
            End If
            ' Height is the plain average of the circle centre z and both line endpoint z values,
            ' not an interpolation along the line.
            Snap_z = (entAus.VertexCoords(1).z + entINt.VertexCoords(1).z + entINt.VertexCoords(2).z) / 3.0#
            IntersezionePerOSNAP = True
        ElseIf (Tipo1 = 1 Or Tipo1 = 11) And (Tipo = 3 Or Tipo = 4) Then
            ' Mirror of the branch above with roles swapped: entAus is the line and entINt the
            ' circle, and the height average uses entINt's centre with entAus's endpoints.
            Call fCAD.intersection_line_circle(entAus.VertexCoords(1).x, entAus.VertexCoords(1).y, entAus.VertexCoords(2).x, entAus.VertexCoords(2).y, entINt.VertexCoords(1).x, entINt.VertexCoords(1).y, entINt.VertexCoords(2).x, ArrAus(2).x, ArrAus(2).y, ArrAus(3).x, ArrAus(3).y)
            If ArrAus(2).x = 0.0# And ArrAus(2).y = 0.0# Then
                IntersezionePerOSNAP = False
                Exit Function
            End If
            V1 = System.Math.Sqrt(((ArrAus(2).x - ArrAus(1).x) ^ 2.0# + (ArrAus(2).y - ArrAus(1).y) ^ 2.0#))
            V2 = System.Math.Sqrt(((ArrAus(3).x - ArrAus(1).x) ^ 2.0# + (ArrAus(3).y - ArrAus(1).y) ^ 2.0#))
            If V1 <= V2 Then
                Snap_x = ArrAus(2).x
                Snap_y = ArrAus(2).y
            Else
                Snap_x = ArrAus(3).x
                Snap_y = ArrAus(3).y
            End If
            Snap_z = (entINt.VertexCoords(1).z + entAus.VertexCoords(1).z + entAus.VertexCoords(2).z) / 3.0#
            IntersezionePerOSNAP = True
            'intersezione circonferenza-circonferenza
        ElseIf (Tipo = 3 Or Tipo = 4) And (Tipo1 = 3 Or Tipo1 = 4) Then 
			' Two-circle case: V1 is the centre distance d, and the radii rA and rI are read from
			' VertexCoords(2).x of each entity.
			V1 = System.Math.Sqrt(((entAus.VertexCoords(1).x - entINt.VertexCoords(1).x) ^ 2.0# + (entAus.VertexCoords(1).y - entINt.VertexCoords(1).y) ^ 2.0#))
			' Rejects circles that are apart or touch outside (d >= rA + rI), and those that are
			' nested, touch inside or share a centre (d <= |rA - rI|). This leaves the triangle
			' built below with a positive area.
			If V1 >= (entAus.VertexCoords(2).x + entINt.VertexCoords(2).x) Or V1 <= Math.Abs(entAus.VertexCoords(2).x - entINt.VertexCoords(2).x) Then
				IntersezionePerOSNAP = False
				Exit Function
			End If
			' V2 is the semiperimeter s of the triangle with sides d, rA and rI, and p_Int is its
			' area by Heron's formula.
			V2 = (V1 + entAus.VertexCoords(2).x + entINt.VertexCoords(2).x) / 2.0#
			p_Int = System.Math.Sqrt((V2 * (V2 - V1) * (V2 - entAus.VertexCoords(2).x) * (V2 - entINt.VertexCoords(2).x)))
			' Each angle comes from area = ½·a·b·sin(angle): t_Int1 is the angle at entINt's
			' centre, t_Int2 the angle at entAus's centre and t_Intersect the angle at the
			' crossing point. Example: centres (0,0) and (8,0), both radii 5, give s = 9 and area
			' = 12. Then t_Int1 = t_Int2 = asin(0.6) ≈ 0.6435 and t_Intersect = asin(0.96) ≈
			' 1.2870.
			t_Int1 = 2.0# * p_Int / (V1 * entINt.VertexCoords(2).x)
			t_Int1 = System.Math.Asin(t_Int1)
			t_Int2 = 2.0# * p_Int / (V1 * entAus.VertexCoords(2).x)
			t_Int2 = System.Math.Asin(t_Int2)
			t_Intersect = 2.0# * p_Int / (entINt.VertexCoords(2).x * entAus.VertexCoords(2).x)
			t_Intersect = System.Math.Asin(t_Intersect)
			
			' Asin returns at most π/2, so a sum that misses π by more than var_global.Teta means
			' one angle is obtuse. That is the angle opposite the longest side, and only it is
			' replaced by π minus itself. In the example the sum is about 2.574 and d = 8 is
			' longest, so t_Intersect becomes about 1.8546 and the sum returns to π.
			If Math.Abs(t_Int1 + t_Int2 + t_Intersect - 3.14159265358979) > var_global.Teta Then
				If V1 > entINt.VertexCoords(2).x And V1 > entAus.VertexCoords(2).x Then
					t_Intersect = 3.14159265358979 - t_Intersect
				End If
				If entAus.VertexCoords(2).x > entINt.VertexCoords(2).x And entAus.VertexCoords(2).x > V1 Then
					t_Int1 = 3.14159265358979 - t_Int1
				End If
				If entINt.VertexCoords(2).x > V1 And entINt.VertexCoords(2).x > entAus.VertexCoords(2).x Then
					t_Int2 = 3.14159265358979 - t_Int2
				End If
			End If
			
			' Cord1/Cord2 are the offset from entINt's centre to entAus's centre, which Azimut
			' turns into the direction Az_Int.
			Cord1 = entAus.VertexCoords(1).x - entINt.VertexCoords(1).x
			Cord2 = entAus.VertexCoords(1).y - entINt.VertexCoords(1).y
			Call ThpCAD.Azimut(Cord1, Cord2, Az_Int)
			' Both crossing points lie on entINt's circle at Az_Int ∓ t_Int1. Since x uses sine
			' and y uses cosine, the angle is measured from the +y axis toward +x. With Az_Int =
			' π/2 in the example, the angles 0.9273 and 2.2143 give (4,3) and (4,-3).
			Xpc = Az_Int - t_Int1
			' Brings the angle back into 0..2π; sine and cosine would give the same point without
			' it.
			If Xpc < 0.0# Then
				Xpc = 2 * Math.PI + Xpc
			End If
			ArrAus(2).x = entINt.VertexCoords(1).x + entINt.VertexCoords(2).x * Math.Sin(Xpc)
			ArrAus(2).y = entINt.VertexCoords(1).y + entINt.VertexCoords(2).x * Math.Cos(Xpc)
			Xpc = Az_Int + t_Int1
			If Xpc > 2 * Math.PI Then
				Xpc = Xpc - 2 * Math.PI
			End If
			ArrAus(3).x = entINt.VertexCoords(1).x + entINt.VertexCoords(2).x * Math.Sin(Xpc)
			ArrAus(3).y = entINt.VertexCoords(1).y + entINt.VertexCoords(2).x * Math.Cos(Xpc)
			' As in the line cases, the candidate nearer ArrAus(1) becomes the snap point.
			V1 = System.Math.Sqrt(((ArrAus(2).x - ArrAus(1).x) ^ 2.0# + (ArrAus(2).y - ArrAus(1).y) ^ 2.0#))
			V2 = System.Math.Sqrt(((ArrAus(3).x - ArrAus(1).x) ^ 2.0# + (ArrAus(3).y - ArrAus(1).y) ^ 2.0#))
			If V1 <= V2 Then
				Snap_x = ArrAus(2).x
				Snap_y = ArrAus(2).y
			Else
				Snap_x = ArrAus(3).x
				Snap_y = ArrAus(3).y
			End If
			' Height is the average of the two centre heights.
			Snap_z = (entAus.VertexCoords(1).z + entINt.VertexCoords(1).z) / 2.0#
			IntersezionePerOSNAP = True
			'intersezione polygon-polygon
        ElseIf (Tipo = 8 Or Tipo = 12 Or Tipo = 13 Or Tipo = 15) And (Tipo1 = 8 Or Tipo1 = 12 Or Tipo1 = 13 Or Tipo1 = 15) Then 
			' Codes 8, 12, 13 and 15 use segment index to index + 1 with no wrap-around, so the
			' caller must pass segment indices whose next vertex exists.
			Call ThpCAD.Intersection3D(entAus.VertexCoords(Snap_Sub_i).x, entAus.VertexCoords(Snap_Sub_i).y, entAus.VertexCoords(Snap_Sub_i).z, entAus.VertexCoords(Snap_Sub_i + 1).x, entAus.VertexCoords(Snap_Sub_i + 1).y, entAus.VertexCoords(Snap_Sub_i + 1).z, entINt.VertexCoords(Sub_Snap).x, entINt.VertexCoords(Sub_Snap).y, entINt.VertexCoords(Sub_Snap).z, entINt.VertexCoords(Sub_Snap + 1).x, entINt.VertexCoords(Sub_Snap + 1).y, entINt.VertexCoords(Sub_Snap + 1).z, Snap_x, Snap_y, Snap_z)
			If Snap_x = 0 And Snap_y = 0 Then
				IntersezionePerOSNAP = False
				Exit Function
			Else
				IntersezionePerOSNAP = True
			End If
			'intersezione rectangle-rectangle
        ElseIf Tipo = 9 And Tipo1 = 9 Then 
			' Rectangle segments wrap: a next index of 4 is reset to 1, so segment 3 runs from
			' vertex 3 back to vertex 1, and any other index is simply used plus one.
			ir = Snap_Sub_i + 1
			ir1 = Sub_Snap + 1
			If ir = 4 Then
				ir = 1
			End If
			If ir1 = 4 Then
				ir1 = 1
			End If
            Call ThpCAD.Intersection3D(entAus.VertexCoords(Snap_Sub_i).x, entAus.VertexCoords(Snap_Sub_i).y, entAus.VertexCoords(Snap_Sub_i).z, entAus.VertexCoords(ir).x, entAus.VertexCoords(ir).y, entAus.VertexCoords(ir).z, entINt.VertexCoords(Sub_Snap).x, entINt.VertexCoords(Sub_Snap).y, entINt.VertexCoords(Sub_Snap).z, entINt.VertexCoords(ir1).x, entINt.VertexCoords(ir1).y, entINt.VertexCoords(ir1).z, Snap_x, Snap_y, Snap_z)
			If Snap_x = 0 And Snap_y = 0 Then
				IntersezionePerOSNAP = False
				Exit Function
			Else
				IntersezionePerOSNAP = True
			End If
			'intersezione primitiva-rectangle
        ElseIf (Tipo = 1 Or Tipo = 11) And Tipo1 = 9 Then 
			' Only entAus is a rectangle here, so only its next index wraps; entINt is intersected
			' through its vertices 1 and 2.
			ir = Snap_Sub_i + 1
			If ir = 4 Then
				ir = 1
			End If
            Call ThpCAD.Intersection3D(entAus.VertexCoords(Snap_Sub_i).x, entAus.VertexCoords(Snap_Sub_i).y, entAus.VertexCoords(Snap_Sub_i).z, entAus.VertexCoords(ir).x, entAus.VertexCoords(ir).y, entAus.VertexCoords(ir).z, entINt.VertexCoords(1).x, entINt.VertexCoords(1).y, entINt.VertexCoords(1).z, entINt.VertexCoords(2).x, entINt.VertexCoords(2).y, entINt.VertexCoords(2).z, Snap_x, Snap_y, Snap_z)
			If Snap_x = 0 And Snap_y = 0 Then
				IntersezionePerOSNAP = False
				Exit Function
			Else
				IntersezionePerOSNAP = True
			End If
        ElseIf Tipo = 9 And (Tipo1 = 1 Or Tipo1 = 11) Then 
			' Reverse of the previous pair: entINt is the rectangle whose segment Sub_Snap wraps,
			' and entAus is the two-vertex segment.
			ir1 = Sub_Snap + 1
			If ir1 = 4 Then
				ir1 = 1
			End If
            Call ThpCAD.Intersection3D(entAus.VertexCoords(1).x, entAus.VertexCoords(1).y, entAus.VertexCoords(1).z, entAus.VertexCoords(2).x, entAus.VertexCoords(2).y, entAus.VertexCoords(2).z, entINt.VertexCoords(Sub_Snap).x, entINt.VertexCoords(Sub_Snap).y, entINt.VertexCoords(Sub_Snap).z, entINt.VertexCoords(ir1).x, entINt.VertexCoords(ir1).y, entINt.VertexCoords(ir1).z, Snap_x, Snap_y, Snap_z)
			If Snap_x = 0 And Snap_y = 0 Then
				IntersezionePerOSNAP = False
				Exit Function
			Else
				IntersezionePerOSNAP = True
			End If
			'intersezione polygon-rectangle
        ElseIf (Tipo = 8 Or Tipo = 13 Or Tipo = 15) And Tipo1 = 9 Then 
			' entAus is the rectangle, so only ir wraps while ir1 on the polygon stays index + 1.
			' Code 12 is absent from this test and its mirror, so a 12/9 pair reaches the final
			' unhandled branch.
			ir = Snap_Sub_i + 1
			ir1 = Sub_Snap + 1
			If ir = 4 Then
				ir = 1
			End If
            Call ThpCAD.Intersection3D(entAus.VertexCoords(Snap_Sub_i).x, entAus.VertexCoords(Snap_Sub_i).y, entAus.VertexCoords(Snap_Sub_i).z, entAus.VertexCoords(ir).x, entAus.VertexCoords(ir).y, entAus.VertexCoords(ir).z, entINt.VertexCoords(Sub_Snap).x, entINt.VertexCoords(Sub_Snap).y, entINt.VertexCoords(Sub_Snap).z, entINt.VertexCoords(ir1).x, entINt.VertexCoords(ir1).y, entINt.VertexCoords(ir1).z, Snap_x, Snap_y, Snap_z)
			If Snap_x = 0 And Snap_y = 0 Then
				IntersezionePerOSNAP = False
				Exit Function
			Else
				IntersezionePerOSNAP = True
			End If
        ElseIf Tipo = 9 And (Tipo1 = 8 Or Tipo1 = 13 Or Tipo1 = 15) Then 
			' Mirror case: entINt is the rectangle, so only ir1 wraps while ir on the polygon
			' stays index + 1.
			ir = Snap_Sub_i + 1
			ir1 = Sub_Snap + 1
			If ir1 = 4 Then
				ir1 = 1
			End If
            Call ThpCAD.Intersection3D(entAus.VertexCoords(Snap_Sub_i).x, entAus.VertexCoords(Snap_Sub_i).y, entAus.VertexCoords(Snap_Sub_i).z, entAus.VertexCoords(ir).x, entAus.VertexCoords(ir).y, entAus.VertexCoords(ir).z, entINt.VertexCoords(Sub_Snap).x, entINt.VertexCoords(Sub_Snap).y, entINt.VertexCoords(Sub_Snap).z, entINt.VertexCoords(ir1).x, entINt.VertexCoords(ir1).y, entINt.VertexCoords(ir1).z, Snap_x, Snap_y, Snap_z)
			If Snap_x = 0 And Snap_y = 0 Then
				IntersezionePerOSNAP = False
				Exit Function
			Else
				IntersezionePerOSNAP = True
			End If
			'intersezione primitiva-polygon
        ElseIf (Tipo = 1 Or Tipo = 11) And (Tipo1 = 8 Or Tipo1 = 12 Or Tipo1 = 13 Or Tipo1 = 15) Then 
            ' Segment Snap_Sub_i of the polygon entAus is intersected with the two-vertex entINt,
            ' with no wrap on the polygon index.
            Call ThpCAD.Intersection3D(entAus.VertexCoords(Snap_Sub_i).x, entAus.VertexCoords(Snap_Sub_i).y, entAus.VertexCoords(Snap_Sub_i).z, entAus.VertexCoords(Snap_Sub_i + 1).x, entAus.VertexCoords(Snap_Sub_i + 1).y, entAus.VertexCoords(Snap_Sub_i + 1).z, entINt.VertexCoords(1).x, entINt.VertexCoords(1).y, entINt.VertexCoords(1).z, entINt.VertexCoords(2).x, entINt.VertexCoords(2).y, entINt.VertexCoords(2).z, Snap_x, Snap_y, Snap_z)
			If Snap_x = 0 And Snap_y = 0 Then
				IntersezionePerOSNAP = False
				Exit Function
			Else
				IntersezionePerOSNAP = True
			End If
        ElseIf (Tipo1 = 1 Or Tipo1 = 11) And (Tipo = 8 Or Tipo = 12 Or Tipo = 13 Or Tipo = 15) Then 
            ' Mirror case: entAus's vertices 1 and 2 against polygon segment Sub_Snap of entINt.
            Call ThpCAD.Intersection3D(entAus.VertexCoords(1).x, entAus.VertexCoords(1).y, entAus.VertexCoords(1).z, entAus.VertexCoords(2).x, entAus.VertexCoords(2).y, entAus.VertexCoords(2).z, entINt.VertexCoords(Sub_Snap).x, entINt.VertexCoords(Sub_Snap).y, entINt.VertexCoords(Sub_Snap).z, entINt.VertexCoords(Sub_Snap + 1).x, entINt.VertexCoords(Sub_Snap + 1).y, entINt.VertexCoords(Sub_Snap + 1).z, Snap_x, Snap_y, Snap_z)
			If Snap_x = 0 And Snap_y = 0 Then
				IntersezionePerOSNAP = False
				Exit Function
			Else
				IntersezionePerOSNAP = True
			End If
			'intersezione polygon-circonferenza
        ElseIf (Tipo = 8 Or Tipo = 12 Or Tipo = 13 Or Tipo = 15) And (Tipo1 = 3 Or Tipo1 = 4) Then 
            ' Polygon segment Sub_Snap of entINt is treated as the line and entAus as the circle;
            ' the nearer of the two returned points is kept as in the line-circle branches.
            Call fCAD.intersection_line_circle(entINt.VertexCoords(Sub_Snap).x, entINt.VertexCoords(Sub_Snap).y, entINt.VertexCoords(Sub_Snap + 1).x, entINt.VertexCoords(Sub_Snap + 1).y, entAus.VertexCoords(1).x, entAus.VertexCoords(1).y, entAus.VertexCoords(2).x, ArrAus(2).x, ArrAus(2).y, ArrAus(3).x, ArrAus(3).y)
            If ArrAus(2).x = 0.0# And ArrAus(2).y = 0.0# Then
                IntersezionePerOSNAP = False
                Exit Function
            End If
            V1 = System.Math.Sqrt(((ArrAus(2).x - ArrAus(1).x) ^ 2.0# + (ArrAus(2).y - ArrAus(1).y) ^ 2.0#))
            V2 = System.Math.Sqrt(((ArrAus(3).x - ArrAus(1).x) ^ 2.0# + (ArrAus(3).y - ArrAus(1).y) ^ 2.0#))
            If V1 <= V2 Then
                Snap_x = ArrAus(2).x
                Snap_y = ArrAus(2).y
            Else
                Snap_x = ArrAus(3).x
                Snap_y = ArrAus(3).y
            End If
            ' Height averages the segment's start vertex z with the circle centre z; the segment's
            ' end vertex does not take part.
            Snap_z = (entINt.VertexCoords(Sub_Snap).z + entAus.VertexCoords(1).z) / 2.0#
            IntersezionePerOSNAP = True
        ElseIf (Tipo1 = 8 Or Tipo1 = 12 Or Tipo1 = 13 Or Tipo1 = 15) And (Tipo = 3 Or Tipo = 4) Then
            ' Mirror case: polygon segment Snap_Sub_i of entAus against the circle entINt.
            Call fCAD.intersection_line_circle(entAus.VertexCoords(Snap_Sub_i).x, entAus.VertexCoords(Snap_Sub_i).y, entAus.VertexCoords(Snap_Sub_i + 1).x, entAus.VertexCoords(Snap_Sub_i + 1).y, entINt.VertexCoords(1).x, entINt.VertexCoords(1).y, entINt.VertexCoords(2).x, ArrAus(2).x, ArrAus(2).y, ArrAus(3).x, ArrAus(3).y)
            If ArrAus(2).x = 0.0# And ArrAus(2).y = 0.0# Then
                IntersezionePerOSNAP = False
                Exit Function
            End If
            V1 = System.Math.Sqrt(((ArrAus(2).x - ArrAus(1).x) ^ 2.0# + (ArrAus(2).y - ArrAus(1).y) ^ 2.0#))
            V2 = System.Math.Sqrt(((ArrAus(3).x - ArrAus(1).x) ^ 2.0# + (ArrAus(3).y - ArrAus(1).y) ^ 2.0#))
            If V1 <= V2 Then
                Snap_x = ArrAus(2).x
                Snap_y = ArrAus(2).y
            Else
                Snap_x = ArrAus(3).x
                Snap_y = ArrAus(3).y
            End If
            Snap_z = (entAus.VertexCoords(Snap_Sub_i).z + entINt.VertexCoords(1).z) / 2.0#
            IntersezionePerOSNAP = True
        Else
            'intersezione non gestita
            IntersezionePerOSNAP = False
        End If
		
	End Function
	
	''' <summary>
	''' Clears selection flags in the active document and redraws only if something was actually
	''' selected. Windows 1, 3 and 4 clear plan entities, topographic points and contours, and the
	''' section window clears section polylines. The entity loop also recomputes
	''' var_global.ParamOnOff as a by-product.
	''' </summary>
	Friend Sub ResetSelezione()
        Dim actwin As AppWindowIDs.ActiveWindowEnum = getActiveWindow()
		Dim aDoc As CubeDocument
		
        aDoc = var_global.getActiveDocument
        aDoc.GetLayers()
		Dim aPTitle As CubePuntiTopo
		aPTitle = aDoc.GetPuntiTopo

        Dim aContTitle As CubeContorni
        aContTitle = aDoc.GetContorni

        Dim entGrafiche As CubeEntDisPianta
        entGrafiche = aDoc.GetEntDisPianta

        Dim aEntProgSez As CubeEntProgSez
        aEntProgSez = aDoc.GetEntProgSez
		
		Dim cnt As Integer
		Dim Trovato As Boolean
		
        If actwin = 1 Or actwin = 3 Or actwin = 4 Then
            ' ParamOnOff is reset first, then set True when any plan entity, selected or not, has
            ' StriNomi equal to "parametratura"; it is only refreshed in windows 1, 3 and 4.
            var_global.ParamOnOff = False
            For cnt = 1 To entGrafiche.GetCount
                Dim enA As Types.Disegno = entGrafiche.EntDisPiantaByIndex(cnt)
                ' Trovato is only ever set to True, so one selected item in any collection is
                ' enough to trigger the redraw.
                If enA.Sel Then
                    Trovato = True
                End If
                enA.Sel = False
                If enA.StriNomi = "parametratura" Then
                    var_global.ParamOnOff = True
                End If
            Next

            ' Topographic point changes are wrapped in NotifyBeginSelection/NotifyEndSelection;
            ' keep the two calls paired around the loop.
            aPTitle.NotifyBeginSelection()
            For cnt = 1 To aPTitle.GetCount
                Dim act As CubePuntoTopo = aPTitle.PointByIndex(cnt)
                If act.Sel Then
                    Trovato = True
                End If
                act.Sel = False
            Next
            aPTitle.NotifyEndSelection()

            For cnt = 1 To aContTitle.GetCount
                Dim aCnt As Contorno = aContTitle.ContornoByIndex(cnt)
                If aCnt.Sel Then
                    Trovato = True
                End If
                aCnt.Sel = False
            Next
        End If

        If actwin = AppWindowIDs.ActiveWindowEnum.Sezione Then
            ' Section polylines are indexed from 0, unlike the 1-based collections above, and are
            ' deselected through MarkAsSelected rather than a Sel field.
            For cnt = 0 To aEntProgSez.GetCount - 1
                Dim aPoli As CubePoliProgSez = aEntProgSez.ProgSezByIndex(cnt)
                If aPoli.IsSelected Then
                    Trovato = True
                End If
                aPoli.MarkAsSelected(False)
            Next
        End If

        ' Skipping the regeneration when nothing was selected avoids a redraw on every reset.
        If Trovato Then RigeneraGrafica(False)
		
	End Sub
	
    ''' <summary>
    ''' Returns True at the first selected item in the category chosen by Flag. Flag 1 means plan
    ''' entities, 2 topographic points, 3 either of those, 4 contours, 5 section polylines, 6
    ''' polygon or rectangle entities or any contour, and 7 text or note entities. Any other Flag,
    ''' or no match, yields False, and nothing is changed or redrawn.
    ''' </summary>
    Friend Function SelezioneAttiva(ByVal Flag As Short) As Boolean

        Dim actwin As AppWindowIDs.ActiveWindowEnum = getActiveWindow()

        Dim aDoc As CubeDocument
        aDoc = var_global.getActiveDocument
        aDoc.GetLayers()

        Dim aPTitle As CubePuntiTopo
        aPTitle = aDoc.GetPuntiTopo
        Dim aContTitle As CubeContorni
        aContTitle = aDoc.GetContorni

        Dim entGrafiche As CubeEntDisPianta
        entGrafiche = aDoc.GetEntDisPianta

        Dim aEntProgSez As CubeEntProgSez
        aEntProgSez = aDoc.GetEntProgSez

        Dim cnt As Integer

        '***** selezione vertici
        If Flag = 1 Or Flag = 3 Then
            Dim ic As Integer
            ' Any selected plan entity counts here, whatever its type.
            For ic = 1 To entGrafiche.GetCount
                If entGrafiche.EntDisPiantaByIndex(ic).Sel Then
                    SelezioneAttiva = True
                    Exit Function
                End If
            Next
        End If

        '***** selezione punti topo
        If Flag = 2 Or Flag = 3 Then
            If aPTitle.IsAnyPointSelected Then
                SelezioneAttiva = True
                Exit Function
            End If
        End If

        '***** selezione contorni
        If Flag = 4 Then
            If aContTitle.IsAnyContornoSelected Then
                SelezioneAttiva = True
                Exit Function
            End If
        End If

        If Flag = 6 Then
            For cnt = 1 To entGrafiche.GetCount
                ' VB's And/Or evaluate every operand, so each pass calls EntDisPiantaByIndex four
                ' times; the test holds only for selected Polygon or Rectangle entities.
                If (entGrafiche.EntDisPiantaByIndex(cnt).EntityType = CubeDoc.Types.EntityTypeEnum.Polygon And entGrafiche.EntDisPiantaByIndex(cnt).Sel) Or (entGrafiche.EntDisPiantaByIndex(cnt).EntityType = CubeDoc.Types.EntityTypeEnum.Rectangle And entGrafiche.EntDisPiantaByIndex(cnt).Sel) Then
                    SelezioneAttiva = True
                    Exit Function
                End If
            Next
            ' For Flag 6 a selected contour is enough even when no polygon or rectangle entity is
            ' selected.
            If aContTitle.IsAnyContornoSelected Then
                SelezioneAttiva = True
                Exit Function
            End If
        End If

        If Flag = 7 Then
            For cnt = 1 To entGrafiche.GetCount
                If (entGrafiche.EntDisPiantaByIndex(cnt).EntityType = CubeDoc.Types.EntityTypeEnum.Text And entGrafiche.EntDisPiantaByIndex(cnt).Sel) Or (entGrafiche.EntDisPiantaByIndex(cnt).EntityType = CubeDoc.Types.EntityTypeEnum.Note And entGrafiche.EntDisPiantaByIndex(cnt).Sel) Then
                    SelezioneAttiva = True
                    Exit Function
                End If
            Next
        End If

        '***** selezione progetto sezioni
        If actwin = AppWindowIDs.ActiveWindowEnum.Sezione Then
            ' Flag 5 is honoured only while the section window is active; elsewhere it falls
            ' through to False.
            If Flag = 5 Then
                For cnt = 0 To aEntProgSez.GetCount - 1
                    If aEntProgSez.ProgSezByIndex(cnt).IsSelected Then
                        SelezioneAttiva = True
                        Exit Function
                    End If
                Next
            End If
        End If

        SelezioneAttiva = False

    End Function
	
	''' <summary>
	''' Empty body; a call does nothing.
	''' </summary>
	Private Sub obsolete_GestioneGrips3D(ByVal e As System.Windows.Forms.MouseEventArgs)
	End Sub
	
    ''' <summary>
    ''' Empty body; a call does nothing.
    ''' </summary>
    Private Sub obsolete_GestioneGrips(ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub
	
	''' <summary>
	''' Applies a keyboard-entered command to the current grip edit, with the class fields TipoGrips
	''' and MemIdSel choosing the target. Values 1 to 100 pass the command to ModificaByGrips for
	''' item MemIdSel. Values 101 to 200 pass it to the topographic point at index MemIdSel. Any
	''' other TipoGrips, including 0, does nothing.
	''' </summary>
	Friend Sub GripsDaTastiera(ByVal StriCmd As String)

        Dim aDoc As CubeDocument
        aDoc = var_global.getActiveDocument
        aDoc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo
        PuntiTopo = aDoc.GetPuntiTopo
		
		If TipoGrips > 0 And TipoGrips <= 100 Then
            ModificaByGrips(StriCmd, MemIdSel, False)
		ElseIf TipoGrips > 100 And TipoGrips <= 200 Then 
            ' MemIdSel is used as an index into the topographic point collection, the same
            ' numbering PointByIndex uses in ResetSelezione.
            Dim ptA As CubePuntoTopo = PuntiTopo.PointByIndex(MemIdSel)
            Call mCAD2DWindow.ModificaByGripsPuntoTopo(StriCmd, ptA, False)
        End If
		
	End Sub
	
	
End Class
