Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    'Zasoby programu (obrazki przycisków) z pliku Resources.resx.
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ZamowieniaGT.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = Value
            End Set
        End Property

        Friend ReadOnly Property Delete_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete_16x16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property delivery_note_16_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delivery_note_16_16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property invoice_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("invoice_16x16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NowaWersjaPlaska() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NowaWersjaPlaska", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property primary_copy_16_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("primary_copy_16_16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Receipt_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Receipt_16x16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Synchronize_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Synchronize_16x16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
