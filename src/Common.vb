Imports EA

''' <summary>
''' Shared repository handle; Nothing until assigned, so check before use.
''' </summary>
Module Common
    'Global Variable
    Public g_rep As Repository
End Module
