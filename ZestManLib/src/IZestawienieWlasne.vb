' Declares a COM interface, identified by its GUID, for an object exposing a name, a description
' and an integer Programy value, and run through Wykonaj.
Option Explicit On
Option Strict On

Imports System
Imports System.Runtime.InteropServices

<ComImport>
<Guid("D2B992DB-4C35-440C-AD64-45FFF669DE93")>
Public Interface IZestawienieWlasne

 <DispId(1)>
 ReadOnly Property Nazwa As <MarshalAs(UnmanagedType.BStr)> String

 <DispId(2)>
 ReadOnly Property Opis As <MarshalAs(UnmanagedType.BStr)> String

 <DispId(3)>
 ReadOnly Property Programy As Integer

 ''' <summary>
 ''' Wykonaj receives the data object as a COM interface pointer, giving the implementation its
 ''' connection and identifiers through IZestawienieComDane.
 ''' </summary>
 <DispId(4)>
 Sub Wykonaj(
  <MarshalAs(UnmanagedType.Interface)>
  pZestawienieComDane As IZestawienieComDane)

End Interface
