' Holds application-wide state in one shared instance reached through the module field Glob:
' database connections, a key generator, a cursor helper, screen-resolution values and an image
' manager.
Imports IxsaLix.Data.Database
Imports IxsaLix.Tools

Public Class GlobalDeclarations
  Public DbConnections As New ConnectionList
  Public UniqKey As New UniqueKey
  Public Cursor As New Tools.Cursor()

  ''' <summary>
  ''' One inch is 2540 hundredths of a millimetre or 1440 twips, so 1440 twips equal 2540 of those
  ''' units.
  ''' </summary>
  Public Const HMM_PER_INCH = 2540
  Public Const TWIPS_PER_INCH = 1440
  Public TWIPS_PER_PIXEL_H As Double = 0
  Public TWIPS_PER_PIXEL_V As Double = 0
  Public PIXEL_PER_INCH_H As Integer = 0
  Public PIXEL_PER_INCH_V As Integer = 0
  Public SCREEN_MM_H As Integer = 0
  Public SCREEN_MM_V As Integer = 0
  Public SCREEN_PIXEL_H As Integer = 0
  Public SCREEN_PIXEL_V As Integer = 0
  Public ResolutionSettingsSet As Boolean = False

  Private imgManager As New ImageManager

  Public ReadOnly Property Image() As ImageManager
    Get
      Return imgManager ' Image manager provides methods to get specific image
    End Get
  End Property
End Class

Public Module GlobMain
  Public Glob As New GlobalDeclarations
End Module
