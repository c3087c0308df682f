Imports System.Data.Common
Imports System.Data.OleDb
Imports LORVAVEX.PROCNASA.BusinessLayer.ConfigPrj
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.Classes.TRD
Imports LORVAVEX.PROCNASA.Data.MasterTables
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Public Class CLS_Library

End Class
