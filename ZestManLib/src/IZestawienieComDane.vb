' Declares a COM interface, matched by its GUID, whose read-only properties expose a connection
' object marshaled as IDispatch, two BSTR strings and two integers.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices

<ComImport>
<Guid("6BE4BFFA-694B-49E9-8697-720B88B6830C")>
Public Interface IZestawienieComDane

 ''' <summary>
 ''' Member order and these DispId numbers define how COM callers reach each property, so changing
 ''' either breaks code bound to this GUID.
 ''' </summary>
 <DispId(1)>
 ReadOnly Property Connection() As <MarshalAs(UnmanagedType.IDispatch)> Object

 <DispId(3)>
 ReadOnly Property Program() As Integer

 <DispId(4)>
 ReadOnly Property WersjaBazyDanych() As <MarshalAs(UnmanagedType.BStr)> String

 <DispId(8)>
 ReadOnly Property PersonelIdentyfikator() As <MarshalAs(UnmanagedType.BStr)> String

 <DispId(13)>
 ReadOnly Property MagazynId() As Integer

End Interface
