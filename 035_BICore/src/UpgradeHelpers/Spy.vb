Imports BICore
#Region " Imports "

Imports System.Runtime.InteropServices

#End Region

'*****************************************************************************************
#Region " Advancors "
'*****************************************************************************************
Namespace Global.UpgradeHelpers
''' <summary>Class which handles unmanaged memory management
''' </summary>
Public MustInherit Class HGlobalBase
    Implements IDisposable

    Protected Const InvalidHandleMessage As String = "Handle cannot be read"

    ''' <summary>The handle to the memory created by Marshal.AllocHGlobal
    ''' </summary>
    Protected Property Handle As IntPtr

    Protected Sub New()

    End Sub

    Private _size As Integer

    ''' <summary>When overriden in a derived class size of the unmanaged memory allocated
    ''' </summary>
    Public Overridable Property Size As Integer
        Get
            Return _size
        End Get
        Protected Set(value As Integer)
            _size = value
        End Set
    End Property

    ''' <summary>To detect redundant disposing calls
    ''' </summary>
    Private disposedValue As Boolean

    ''' <summary>Disposes object and free the unmanaged memory allocated
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

            ' Only a positive handle is freed, and it is then zeroed, so calling again never frees
            ' the same block twice.
            If CLng(Me.Handle) > 0 Then
                System.Runtime.InteropServices.Marshal.FreeHGlobal(Me.Handle)
                Me.Handle = IntPtr.Zero
                ' The item won't be usable anymore.
                Me.Size = 0
            End If
        End If
        ' Set whether or not anything was freed, so every later call does nothing.
        Me.disposedValue = True
    End Sub

    ''' <summary>The Dispose method performs the same function as the Close method. By implementing Dispose, you can use the using (C#) or Using (Visual Basic) statement to automatically reclaim the resources used by the object. Every time you use a protected resource such as database or file handle you must write code to check if resource is deallocated before closing it. This kind of code is error prone and introduces subtle bugs that are hard to find. The utility of the Dispose methods help in avoiding many common resource leaks, such as forgetting to free a resource and forgetting to free the resource more than once.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the runtime not to finalize this object, since its memory has already been freed.
        GC.SuppressFinalize(Me)
    End Sub

    Public Function ToIntPtr() As IntPtr
        Return Me.Handle
    End Function

    Public Function GetSize() As Integer
        Return Me.Size
    End Function

    ''' <summary>
    ''' Lets an instance be passed wherever an IntPtr is expected. A Nothing instance raises
    ''' NullReferenceException here instead of giving IntPtr.Zero.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal instance As HGlobalBase) As IntPtr
        Return instance.Handle
    End Operator

End Class

''' <summary>Helper type which allocates unmanaged memory for an integer
''' </summary>
Public Class HGlobalInteger
    Inherits HGlobalBase

    ''' <summary>Creates an instance storing a copy of value into allocated unmanaged memory
    ''' </summary>
    ''' <param name="value">Value to be copied into unmanaged memory
    ''' </param>
    ''' <param name="doCopy">True if initial contents of unmanaged memory should be set; otherwise, false
    ''' </param>
    ''' <remarks>By default the initial value of the unmanaged memory is random
    ''' </remarks>
    Public Sub New(ByVal value As Integer, Optional ByVal doCopy As Boolean = False)
        ' Marshal.SizeOf of an Integer is 4, so 4 bytes are allocated.
        MyBase.Size = System.Runtime.InteropServices.Marshal.SizeOf(value)
        Me.Handle = System.Runtime.InteropServices.Marshal.AllocHGlobal(MyBase.Size)
        ' Without doCopy the block keeps whatever AllocHGlobal left there, and GetValue returns
        ' that.
        If doCopy Then System.Runtime.InteropServices.Marshal.WriteInt32(Me.Handle, value)
    End Sub

    ''' <summary>Gets the value from unmanaged memory
    ''' </summary>
    Public Function GetValue() As Integer
        ' After Dispose the handle is zero, so reading throws.
        If CLng(Me.Handle) < 1 Then
            Throw New InvalidOperationException(InvalidHandleMessage)
        End If
        Return System.Runtime.InteropServices.Marshal.ReadInt32(Me.Handle)
    End Function

End Class

''' <summary>Helper type which allocates unmanaged memory for any value type
''' </summary>
''' <typeparam name="T">Any value type
''' </typeparam>
Public Class HGlobalStructure(Of T As Structure)
    Inherits HGlobalBase

    ''' <summary>Creates an instance storing a copy of value into allocated unmanaged memory
    ''' </summary>
    ''' <param name="value">Value to be copied into unmanaged memory
    ''' </param>
    ''' <param name="doCopy">True if initial contents of unmanaged memory should be set; otherwise, false
    ''' </param>
    ''' <remarks>By default the initial value of the unmanaged memory is random
    ''' </remarks>
    Public Sub New(ByVal value As T, Optional ByVal doCopy As Boolean = False)
        ' Uses the marshaled size of T, which can differ from its managed size.
        MyBase.Size = System.Runtime.InteropServices.Marshal.SizeOf(value)
        Me.Handle = System.Runtime.InteropServices.Marshal.AllocHGlobal(MyBase.Size)
        ' False because the block is newly allocated and has no old contents to free.
        If doCopy Then System.Runtime.InteropServices.Marshal.StructureToPtr(value, Me.Handle, False)
    End Sub

    ''' <summary>Gets the value from unmanaged memory
    ''' </summary>
    Public Function GetValue() As T
        Return System.Runtime.InteropServices.Marshal.PtrToStructure(Of T)(Me.Handle)
    End Function

End Class

''' <summary>Shortcut type which allocates unmanaged memory that encapsulates UNICODE string
''' </summary>
Public Class HGlobalString
    Inherits HGlobalBase

    Public Sub New(ByVal value As String)
        If value Is Nothing Then
            Throw New ArgumentNullException("value")
        End If
        ' Allocates the UTF-16 characters plus a terminating nul, so "abc" takes 8 bytes.
        Me.Handle = System.Runtime.InteropServices.Marshal.StringToHGlobalUni(value)
        ' As defined in the base class, this member should remain zero.
        MyBase.Size = 0
    End Sub

    ''' <summary>Captures the unmanaged memory size allocated for a string at construction time
    ''' </summary>
    ''' <remarks>This member always returns 0, as UNICODE string is nul terminated
    ''' </remarks>
    Public Overloads Overrides Property Size As Integer
        Get
            Return MyBase.Size
        End Get
        Protected Set(value As Integer)
            MyBase.Size = value
        End Set
    End Property

    ''' <summary>Gets the string from unmanaged memory
    ''' </summary>
    Public Function GetValue() As String
        If CLng(Me.Handle) < 1 Then
            Throw New InvalidOperationException(InvalidHandleMessage)
        End If
        ' Reads up to the first nul, so text after an embedded nul is lost.
        Return Marshal.PtrToStringUni(Me.Handle)
    End Function

End Class

''' <summary>Shortcut type which allocates unmanaged memory that encapsulates any number of bytes
''' </summary>
Public Class HGlobalBytes
    Inherits HGlobalBase

    Public Sub New(ByVal cb As Integer)
        ' A count of zero or less throws.
        If cb < 1 Then
            Throw New ArgumentException("cb must be greater than Or equal To zero")
        Else
            MyBase.Size = cb
            Me.Handle = System.Runtime.InteropServices.Marshal.AllocHGlobal(cb)
        End If
    End Sub

    ''' <summary>Gets the bytes from unmanaged memory
    ''' </summary>
    Public Function GetValue() As Byte()
        If CLng(Me.Handle) < 1 Then
            Throw New InvalidOperationException(InvalidHandleMessage)
        End If
        ' A VB array bound is the last index, so Size - 1 gives Size bytes; cb 16 gives
        ' result(15).
        Dim result(MyBase.Size - 1) As Byte
        System.Runtime.InteropServices.Marshal.Copy(Me.Handle, result, 0, MyBase.Size)
        Return result
    End Function

End Class

End Namespace
#End Region
