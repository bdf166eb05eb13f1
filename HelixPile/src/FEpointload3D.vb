''' <summary>
''' Holds 3D point loads whose forces and moments vary by stage, a staged soil point load with
''' forces only, a fixed single-value point load, and a load on a triangular element given by three
''' nodal vectors. The point loads are used in order: addMesh adds the load position as a mesh
''' point, FindNode or FindSoilNodes then binds LoadNode to the node at that exact position, and
''' record, which reads LoadNode.id, writes one line for an active stage. updateGraphics rebuilds
''' the drawable objects for one stage and renderGraphics draws them. getMaxLoad returns a magnitude
''' of at least 1.0 across all stages. The stage index stg indexes every per-stage array, including
''' isActive, so each array must cover it.
''' </summary>
Public Class FEpointload3D

''' <summary>
''' Per-stage components indexed by stg. getMaxLoad walks up to Pz's upper bound for both forces and
''' moments, so the other five arrays must be at least as long as Pz.
''' </summary>
Public Px() As Double
 Public Py() As Double
 Public Pz() As Double
 Public Mx() As Double
 Public My() As Double
 Public Mz() As Double
 
 Public x As Double
  Public y As Double
  Public z As Double
  Public isActive() As Boolean
  Public LoadNode As FEnode3D
  
   ''' <summary>
   ''' Filled only by updateGraphics and read by renderGraphics; it stays empty until updateGraphics
   ''' runs.
   ''' </summary>
   Private GraphicsObjects As List(Of GraphicsObjectInt) = New List(Of GraphicsObjectInt)
  ''' <summary>
  ''' The arrays are reference types, so the fields share them with the caller and later edits to
  ''' the caller's arrays show up here.
  ''' </summary>
  Sub New(ByRef x As double, ByRef y As double, ByRef z As Double, ByRef px As Double(), ByRef py As Double(), ByRef pz As Double(), ByRef mx As Double(), ByRef my As Double(), ByRef mz As Double(), ByRef isActive() As Boolean)
   
   Me.isActive = isActive
  
   
   Me.x = x
   Me.y = y
   Me.z = z
   Me.Px = px
   Me.Py = py
   Me.Pz = pz
   Me.Mx = mx
   Me.My = my
   Me.Mz = mz
  End Sub
  
  Friend Sub addMesh(ByRef mesh As Gmsh3D)
   Dim newpoint_top As Integer
   ' The returned index selects the mesh point at the load position, and both inclusion flags are
   ' set on it.
   newpoint_top = mesh.addgetPointInVolume(Me.x, Me.y, Me.z)
   mesh.points(newpoint_top).addInSurfaces = True
   mesh.points(newpoint_top).addInLines = True
   
   
  End Sub
  
   Public Sub FindNode(ByRef slabNodes As List(Of FEnode3D))
   Dim n As Integer
   Dim n_nodes As Integer = slabNodes.Count - 1
   For n = 0 To n_nodes
    ' Coordinates are compared exactly, so only a node at the identical position matches. The
    ' first match wins, and if nothing matches LoadNode keeps its previous value.
    If slabNodes(n).x = Me.x AndAlso slabNodes(n).y = Me.y AndAlso slabNodes(n).z = Me.z Then
     LoadNode = slabNodes(n)
     Exit Sub
     End If
    Next
   
   
   End Sub
  
  Public Sub record(ByRef outputfile As System.IO.StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
   ' The empty Then branch writes nothing when structures are disabled or the stage is inactive.
   If disablestruct OrElse isActive(stg) = False Then
    Else 
  ' Produces, for example, "POINTLOAD 12;FX=0;FY=0;FZ=-50;MX=0;MY=0;MZ=0". The & operator formats
  ' each Double with the current culture.
  outputfile.WriteLine("POINTLOAD " & LoadNode.id & ";" & "FX=" & Px(stg) & ";" & "FY=" & Py(stg) & ";" & "FZ=" & Pz(stg) & ";" & "MX=" & Mx(stg) & ";" & "MY=" & Me.My(stg) & ";" & "MZ=" & Mz(stg))
  End If
  End Sub
  
  Public Sub updateGraphics(ByRef Arrow_t As Double, ByRef scale_Force As Double, ByRef scale_Moment As Double, ByRef stg As Integer, ByRef color As System.Drawing.Color)
   ' color is ByRef, so an inactive stage also turns the caller's variable DarkSlateGray.
   If isActive(stg)=False Then color = Drawing.Color.DarkSlateGray
   
  Me.GraphicsObjects.Clear()
   
   	Dim t As New GraphicsObjectInt
   	' The arrow is anchored 15 units above the load point, and its length is scale_Force times the
   	' force magnitude. For example, Px=3, Py=0, Pz=4 gives a magnitude of 5, and a scale of 2
   	' gives length 10.
   	t.createArrow({CSng(Me.x),CSng(Me.y),CSng(15 + Me.z)},{CSng(Px(stg)), CSng(Py(stg)), CSng(Pz(stg))},Arrow_t,scale_Force*Math.Sqrt(Px(stg)^2+Py(stg)^2+Pz(stg)^2), color)
	Me.GraphicsObjects.Add(t)
	
   	Dim t2 As New GraphicsObjectInt
   	' A line runs from the anchor back along the scaled force, raised by the same 15. At x=0 with
   	' Px=3 and a scale of 2, it spans x from -6 to 0.
   	t2.createPerimeter({Me.x-Px(stg)*scale_Force,Me.x},{Me.y-Py(stg) * scale_Force,Me.y},{Me.z-Pz(stg) * scale_Force+15,Me.z+15},color)
	Me.GraphicsObjects.Add(t2)
	
	Dim t3 As New GraphicsObjectInt
	' The moment arc shares the force arrow's anchor and is scaled by the moment magnitude.
	t3.createArcMoment({CSng(Me.x),CSng(Me.y),CSng(15 + Me.z)},{CSng(Mx(stg)), CSng(Me.My(stg)), CSng(Mz(stg))},Arrow_t,scale_Moment*Math.Sqrt(Mx(stg)^2+Me.My(stg)^2+Mz(stg)^2), color)
	Me.GraphicsObjects.Add(t3)
   
   
  
  End Sub
  
  Public Sub renderGraphics()
   Dim n As Integer
   For n = 0 To Me.GraphicsObjects.Count - 1
    ' Each object is drawn as a wire and then as filled graphics.
    Me.GraphicsObjects(n).drawWire()
    Me.GraphicsObjects(n).drawGraphics()
   Next
   End Sub
  
  Public Function getMaxLoad() As Double
   ' Starting at 1.0 keeps the result at least 1, so all-zero loads return 1.0 rather than 0.
   Dim sum As Double = 1.0
   Dim n As Integer
	For n = 0 To Pz.GetUpperBound(0)
	 sum = Math.Max(sum, Math.Sqrt(Px(n)^2 + Py(n)^2+Pz(n)^2))
	 Next
	' The moment pass also uses Pz's bound, which assumes the moment arrays have the same length.
	For n = 0 To Pz.GetUpperBound(0)
	sum = Math.Max(sum, Math.Sqrt(Mx(n)^2 + Me.My(n)^2+Mz(n)^2))
    Next
   Return sum
   End Function
  
  End Class
  
  ''' <summary>
  ''' A single load with no stages, activity flags, node binding or graphics.
  ''' </summary>
  Public Class FEpointload3DOF3D
   Public x As Double
   Public y As Double
   Public z As Double
   Public Px As Double
   Public Py As Double
   Public Pz As Double
   Sub New(ByRef x As double, ByRef y As double, ByRef z As Double, ByRef px As Double, ByRef py As Double, ByRef pz As Double)
   Me.x = x
   Me.y = y
   Me.z = z
   Me.Px = px
   Me.Py = py
   Me.Pz = pz
  End Sub
  End Class
  
  
  
  
  ''' <summary>
  ''' Mirrors FEpointload3D without moments, so record writes forces only and there is no moment
  ''' arc.
  ''' </summary>
  Public Class FEpointloadSoil3D

Public Px() As Double

 Public Py() As Double

 Public Pz() As Double

 Public x As Double
  Public y As Double
  Public z As Double
  Public isActive() As Boolean
  Public LoadNode As FEnode3D
  
   Private GraphicsObjects As List(Of GraphicsObjectInt) = New List(Of GraphicsObjectInt)
  Sub New(ByRef x As double, ByRef y As double, ByRef z As Double, ByRef px As Double(), ByRef py As Double(), ByRef pz As Double(), ByRef isActive() As Boolean)
   
   Me.isActive = isActive
  
   
   Me.x = x
   Me.y = y
   Me.z = z
   Me.Px = px
   Me.Py = py
   Me.Pz = pz
  
  End Sub
  
  Friend Sub addMesh(ByRef mesh As Gmsh3D)
   Dim newpoint_top As Integer
   newpoint_top = mesh.addgetPointInVolume(Me.x, Me.y, Me.z)
   mesh.points(newpoint_top).addInSurfaces = True
   mesh.points(newpoint_top).addInLines = True
   
  End Sub
   ''' <summary>
   ''' Binds by exact coordinate match. The first match wins, and with no match LoadNode is left
   ''' unchanged.
   ''' </summary>
   Public Sub FindSoilNodes(ByRef soilNodes As List(Of FEnode3D))
   Dim n As Integer
   Dim n_nodes As Integer = soilNodes.Count - 1
   For n = 0 To n_nodes
    If soilNodes(n).x = Me.x AndAlso soilNodes(n).y = Me.y AndAlso soilNodes(n).z = Me.z Then
     LoadNode = soilNodes(n)
     Exit Sub
     End If
    Next
   
   
   End Sub
  
  Public Sub record(ByRef outputfile As System.IO.StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
   If disablestruct OrElse isActive(stg) = False Then
   
    Else 
  ' Produces, for example, "POINTLOADSOIL 7;FX=0;FY=0;FZ=-20", written only for active stages with
  ' structures enabled.
  outputfile.WriteLine("POINTLOADSOIL " & LoadNode.id & ";" & "FX=" & Px(stg) & ";" & "FY=" & Py(stg) & ";" & "FZ=" & Pz(stg))
  End If
  End Sub
  
   Public Sub updateGraphics(ByRef Arrow_t As Double, ByRef scale_Force As Double, ByRef stg As Integer, ByRef color As System.Drawing.Color)
   If isActive(stg)=False Then color = Drawing.Color.DarkSlateGray
   
  Me.GraphicsObjects.Clear()
   
   	Dim t As New GraphicsObjectInt
   	' Uses the same 15-unit offset above the load point as FEpointload3D.
   	t.createArrow({CSng(Me.x),CSng(Me.y),CSng(15 + Me.z)},{CSng(Px(stg)), CSng(Py(stg)), CSng(Pz(stg))},Arrow_t,scale_Force* Math.Sqrt(Px(stg)^2+Py(stg)^2+Pz(stg)^2), color)
	Me.GraphicsObjects.Add(t)
	
   	Dim t2 As New GraphicsObjectInt
   	t2.createPerimeter({Me.x-Px(stg)*scale_Force,Me.x},{Me.y-Py(stg) * scale_Force,Me.y},{Me.z-Pz(stg) * scale_Force+15,Me.z+15},color)
	Me.GraphicsObjects.Add(t2)
   
  
  End Sub
  
  Public Sub renderGraphics()
   Dim n As Integer
   For n = 0 To Me.GraphicsObjects.Count - 1
    Me.GraphicsObjects(n).drawWire()
    Me.GraphicsObjects(n).drawGraphics()
   Next
   End Sub
  
  ''' <summary>
  ''' Only forces are considered, with a floor of 1.0.
  ''' </summary>
  Public Function getMaxLoad() As Double
   Dim sum As Double = 1.0
   Dim n As Integer
	For n = 0 To Pz.GetUpperBound(0)
	 sum = Math.Max(sum, Math.Sqrt(Px(n)^2 + Py(n)^2+Pz(n)^2))
	 Next
	 
   Return sum
   End Function
  
  End Class
  
  
  ''' <summary>
  ''' Each node vector holds x, y and z components, and the load is tied to the three nodes of
  ''' loadElement.
  ''' </summary>
  Public Class FEShellAreaLoad3D_meshless
  
  Public Q1() As Double
  Public Q2() As Double
  Public Q3() As Double
   
    Public P1x As Double
   Public P1y As Double
   Public P1z As Double
   
   Public P2x As Double
   Public P2y As Double
   Public P2z As Double
   
    Public P3x As Double
   Public P3y As Double
   Public P3z As Double
   
  Public loadElement As FElinearTriangle3D
  
  Public isActive() As Boolean

  ''' <summary>
  ''' The load vectors at the three nodes of element (x, y, z each), active in the stages flagged.
  ''' </summary>
  Public Sub New(ByRef q1() As Double, ByRef q2() As Double, ByRef q3() As Double, ByRef isActive() As Boolean, ByRef element As FElinearTriangle3D)
   ' The Q arrays are kept by reference for drawing, but their components are copied once into the
   ' P scalars that record writes. A later change to a Q array therefore shows in the graphics but
   ' not in the output.
   Me.Q1 = q1 : Me.Q2 = q2 : Me.Q3 = q3
   P1x = q1(0) : P1y = q1(1) : P1z = q1(2)
   P2x = q2(0) : P2y = q2(1) : P2z = q2(2)
   P3x = q3(0) : P3y = q3(1) : P3z = q3(2)
   Me.isActive = isActive
   Me.loadElement = element
  End Sub
  
  
  	Private q1_toline() As Double
   Private q2_toline() As Double
   
   Private GraphicsObjects As List(Of GraphicsObjectInt) = New List(Of GraphicsObjectInt)
   
    Public Sub record(ByRef outputfile As System.IO.StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
  
  If disablestruct OrElse isActive(stg) = False Then
  Else 
  ' Writes one line per element node, and the moment fields are always the constant 1. stg only
  ' gates the write, so every active stage writes the same values.
  outputfile.WriteLine("SHELLAREALOAD3D " & loadElement.Node1.id & ";" & "PX=" & P1x & ";" & "PY=" & P1y & ";" & "PZ=" & P1z & ";" & "MX=" & 1 & ";" & "MY=" & 1 & ";" & "MZ=" & 1)
  outputfile.WriteLine("SHELLAREALOAD3D " & loadElement.Node2.id & ";" & "PX=" & P2x & ";" & "PY=" & P2y & ";" & "PZ=" & P2z & ";" & "MX=" & 1 & ";" & "MY=" & 1 & ";" & "MZ=" & 1)
  outputfile.WriteLine("SHELLAREALOAD3D " & loadElement.Node3.id & ";" & "PX=" & P3x & ";" & "PY=" & P3y & ";" & "PZ=" & P3z & ";" & "MX=" & 1 & ";" & "MY=" & 1 & ";" & "MZ=" & 1)
End If
  End Sub
  
  Public Sub updateGraphics(ByRef Arrow_t As Double, ByRef scale_trap As Double, ByRef stg As Integer, ByRef color As System.Drawing.Color)
  
   If isActive(stg)=False Then color = Drawing.Color.DarkSlateGray
   
   Me.GraphicsObjects.Clear()
   
   
   Dim t1 As New GraphicsObjectInt
   ' Unlike the point loads, these arrows start at the nodes themselves, with no vertical offset.
   t1.createArrow({CSng(loadElement.Node1.x),CSng(loadElement.Node1.y),CSng(loadElement.Node1.z)},{CSng(Me.Q1(0)),CSng(Me.Q1(1)),CSng(Me.Q1(2))},Arrow_t,scale_trap * Math.Sqrt(Q1(0)^2 + Q1(1)^2 + Q1(2)^2), color)
   Me.GraphicsObjects.Add(t1)
   
    Dim t2 As New GraphicsObjectInt
   t2.createArrow({CSng(loadElement.Node2.x),CSng(loadElement.Node2.y),CSng(loadElement.Node2.z)},{CSng(Me.Q2(0)),CSng(Me.Q2(1)),CSng(Me.Q2(2))},Arrow_t,scale_trap * Math.Sqrt(Q2(0)^2 + Q2(1)^2 + Q2(2)^2), color)
   Me.GraphicsObjects.Add(t2)
   
   
    Dim t3 As New GraphicsObjectInt
   t3.createArrow({CSng(loadElement.Node3.x),CSng(loadElement.Node3.y),CSng(loadElement.Node3.z)},{CSng(Me.Q3(0)),CSng(Me.Q3(1)),CSng(Me.Q3(2))},Arrow_t,scale_trap * Math.Sqrt(Q3(0)^2 + Q3(1)^2 + Q3(2)^2), color)
   Me.GraphicsObjects.Add(t3)
   
   Dim t4 As New GraphicsObjectInt
   ' The outline is drawn through the three arrow tails, each node moved back by its scaled
   ' vector.
   t4.createPerimeter({loadElement.Node1.x-Me.Q1(0)*scale_trap,loadElement.Node2.x-Me.Q2(0)*scale_trap,loadElement.Node3.x-Me.Q3(0)*scale_trap},{loadElement.Node1.y-Me.Q1(1)*scale_trap,loadElement.Node2.y-Me.Q2(1)*scale_trap,loadElement.Node3.y-Me.Q3(1)*scale_trap},{loadElement.Node1.z-Me.Q1(2)*scale_trap,loadElement.Node2.z-Me.Q2(2)*scale_trap,loadElement.Node3.z-Me.Q3(2)*scale_trap},color)
   Me.GraphicsObjects.Add(t4)
   
    Dim t5 As New GraphicsObjectInt
   ' The outline of the element triangle itself.
   t5.createPerimeter({loadElement.Node1.x,loadElement.Node2.x,loadElement.Node3.x},{loadElement.Node1.y,loadElement.Node2.y,loadElement.Node3.y},{loadElement.Node1.z,loadElement.Node2.z,loadElement.Node3.z},color)
   Me.GraphicsObjects.Add(t5)
   
   
  End Sub
  
   Public Sub renderGraphics()
   Dim n As Integer
	 ' This depends on the order set in updateGraphics: the three arrows are fully drawn and the
	 ' last two objects, the outlines, only as wire. It must run after updateGraphics, or the
	 ' index Count-2 falls outside the list.
	 For n = 0 To Me.GraphicsObjects.Count - 3
    Me.GraphicsObjects(n).drawWire()
    Me.GraphicsObjects(n).drawGraphics()
   Next
   Me.GraphicsObjects(Me.GraphicsObjects.Count-2).drawWire()
     Me.GraphicsObjects(Me.GraphicsObjects.Count-1).drawWire()
   End Sub
  
  
   Public Function getMaxLoad() As Double
  
   
   ' Returns the largest of 1.0 and the three nodal magnitudes. For example, vectors of length 0,
   ' 3 and 5 give 5.
   Return Math.Max(Math.Max(Math.Max(1.0, Math.Sqrt(Q1(0)^2 + Q1(1)^2 + Q1(2)^2)),Math.Sqrt(Q2(0)^2 + Q2(1)^2 + Q2(2)^2)),Math.Sqrt(Q3(0)^2 + Q3(1)^2 + Q3(2)^2))
   
   
   End Function
  
  End Class
