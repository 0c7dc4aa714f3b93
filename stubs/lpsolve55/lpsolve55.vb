' Stand-in for the lp_solve 5.5 .NET binding (class lpsolve55, lp_solve's own wrapper of lpsolve55.dll):
' the members the add-in calls (get_rh, set_rh, delete_lp in frmAjustaPMin) and those an LP model class needs to
' build and solve its model, P/Invoked from Debian's /usr/lib/lp_solve/liblpsolve55.so (see lpsolve55.dll.config).
' lprec handles are IntPtr; rows and columns count from 1 as in the C API; MYBOOL results are Boolean.
Imports System.Runtime.InteropServices

Public Class lpsolve55

    Private Const LpLib As String = "lpsolve55"

    ' Constraint types.
    Public Const LE As Integer = 1
    Public Const EQ As Integer = 3

    ' Verbosity levels (set_verbose).
    Public Const CRITICAL As Integer = 1
    Public Const NORMAL As Integer = 4

    ' Results of solve.
    Public Const OPTIMAL As Integer = 0
    Public Const SUBOPTIMAL As Integer = 1
    Public Const INFEASIBLE As Integer = 2

    <DllImport(LpLib, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function make_lp(rows As Integer, columns As Integer) As IntPtr
    End Function

    <DllImport(LpLib, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Sub delete_lp(lp As IntPtr)
    End Sub

    <DllImport(LpLib, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Sub set_verbose(lp As IntPtr, verbose As Integer)
    End Sub

    <DllImport(LpLib, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Sub set_minim(lp As IntPtr)
    End Sub

    <DllImport(LpLib, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Sub set_maxim(lp As IntPtr)
    End Sub

    <DllImport(LpLib, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function set_add_rowmode(lp As IntPtr, <MarshalAs(UnmanagedType.U1)> turnon As Boolean) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function

    ''' <summary>Sets count objective coefficients row() of the columns colno() (1-based).</summary>
    <DllImport(LpLib, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function set_obj_fnex(lp As IntPtr, count As Integer, row As Double(), colno As Integer()) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function

    ''' <summary>Adds the row sum(row(i) * x(colno(i))) constr_type rh.</summary>
    <DllImport(LpLib, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function add_constraintex(lp As IntPtr, count As Integer, row As Double(), colno As Integer(), constr_type As Integer, rh As Double) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function

    <DllImport(LpLib, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function set_rh(lp As IntPtr, row As Integer, value As Double) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function

    <DllImport(LpLib, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function get_rh(lp As IntPtr, row As Integer) As Double
    End Function

    ''' <summary>OPTIMAL (0), SUBOPTIMAL (1), INFEASIBLE (2), UNBOUNDED (3), ... or a negative error.</summary>
    <DllImport(LpLib, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function solve(lp As IntPtr) As Integer
    End Function

    <DllImport(LpLib, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function get_objective(lp As IntPtr) As Double
    End Function

    ''' <summary>Fills var(0 .. Ncolumns - 1) with the values of columns 1 .. Ncolumns.</summary>
    <DllImport(LpLib, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function get_variables(lp As IntPtr, <[In], Out> var As Double()) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function

    <DllImport(LpLib, CallingConvention:=CallingConvention.Cdecl, CharSet:=CharSet.Ansi, BestFitMapping:=False)>
    Public Shared Function write_lp(lp As IntPtr, filename As String) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function

End Class
