Imports System

''' <summary>
''' Describes the type of parameter that is being reported on, when an error occurs.
''' </summary>
''' <remarks></remarks>
Public Enum ErrorParameterType
  ''' <summary>
  ''' No parameter type.
  ''' </summary>
  ''' <remarks></remarks>
  None
  ''' <summary>
  ''' Temperature in Degrees C.
  ''' </summary>
  ''' <remarks></remarks>
  DegC
  ''' <summary>
  ''' Energy in Watts.
  ''' </summary>
  ''' <remarks></remarks>
  Watts
End Enum
