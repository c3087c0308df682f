using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using System.Reflection;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.PROCNASA;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess
{
    /// <summary>
    /// Representa la clase de comunicacion con la base de datos para los XML de los Satelites.
    /// </summary>
    public class CLS_SATProcess_DAL
    {
        /// <summary>
        /// Variable que obtiene la cadena de Conexion proveniente de las propiedades del proyecto.
        /// </summary>
        string _connectionString;
        /// <summary>
        /// Contiene el nombre de la tabla relacionada a la clase
        /// </summary>
        public const string ProcessTableName = "SATProcess";
        #region Nombres de tablas
        /// <summary>
        /// Contiene el nombre de la tabla relacionada a la clase
        /// </summary>
        public const string CANCTableName = "SATProcessCANC";
        /// <summary>
        /// Contiene el nombre de la tabla relacionada a la clase
        /// </summary>
        public const string CFDITableName = "SATProcessCFDI";
        #endregion

        #region Clases Propias
        /// <summary>
        /// Clase con configuracion general del sistema.
        /// </summary>
        CLS_GeneralConfig_Info mGeneralConfig;
        /// <summary>
        /// Clase con métodos para obtener la configuración del sistema.
        /// </summary>
        CLS_GeneralConfig_BAL mGeneralConfig_BAL = new CLS_GeneralConfig_BAL();
        #endregion

        #region VARIABLES GLOBALES
        /// <summary>
        /// Lista de libros que se requieren realizar bulk insert
        /// </summary>
        private List<SATBooks> _BookList;
        /// <summary>
        /// Numero del IdMaestra actual -1 
        /// </summary>
        private int _IdMaestra;
        /// <summary>
        /// Numero del IdComprobante actual -1 
        /// </summary>
        private int _IdComprobante;
        /// <summary>
        /// Numero del IdImpuestoTras actual -1 
        /// </summary>
        private int _IdImpuestoTras;
        /// <summary>
        /// Numero del IdImpuestoRet actual -1 
        /// </summary>
        private int _IdImpuestoRet;
        /// <summary>
        /// Numero del IdPago actual -1 
        /// </summary>
        private int _IdPago;
        /// <summary>
        /// Numero del IdPagoDocto actual -1 
        /// </summary>
        private int _IdPagoDocto;
        /// <summary>
        /// Numero del IdPagoImpuesto actual -1 
        /// </summary>
        private int _IdPagoImpuesto;
        /// <summary>
        /// Numero del IdPagoTras actual -1 
        /// </summary>
        private int _IdPagoTras;
        /// <summary>
        /// Numero del IdPagoRet actual -1 
        /// </summary>
        private int _IdPagoRet;
        /// <summary>
        /// Numero del IdRecibo actual -1 
        /// </summary>
        private int _IdRecibo;
        /// <summary>
        /// Numero del IdBitacora actual -1
        /// </summary>
        private int _IdBitacora;
        /// <summary>
        /// Numero del IdComercioExteriorSAT actual -1
        /// </summary>
        private int _IdComercioExteriorSAT;
        /// <summary>
        /// Numero del IdComercioExteriorMercanciaSAT actual -1
        /// </summary>
        private int _IdComercioExteriorMercanciaSAT;
        /// <summary>
        /// Numero del IdMercanciaDescripcionEspecificaSAT actual -1
        /// </summary>
        private int _IdMercanciaDescripcionEspecificaSAT;
        /// <summary>
        /// Numero del IdImpuestoProducto actual -1 
        /// </summary>
        private int _IdImpuestoProducto;
        /// <summary>
        /// Numero del IdDetalleComprobante actual -1 
        /// </summary>
        private int _IdDetalleComprobante;
        /// <summary>
        /// Numero del IdnumOrden actual -1 
        /// </summary>
        private int _IdnumOrden;
        /// <summary>
        /// Numero del IdValesDeDespensa
        /// </summary>
        private int _IdValesDeDespensa;
        /// <summary>
        /// Numero del IdValesDeDespensaDET
        /// </summary>
        private int _IdValesDeDespensaDET;
        /// <summary>
        /// Numero de la cve_Maestra actual -1 
        /// </summary>
        private int _Cve_Maestra;
        /// <summary>
        /// Numero de la cve_Comprobante actual -1 
        /// </summary>
        private int _Cve_Comprobante;
        /// <summary>
        /// Numero de la cve_ImpuestoTras actual -1 
        /// </summary>
        private int _Cve_ImpuestoTras;
        /// <summary>
        /// Numero de la cve_ImpuestoRet actual -1 
        /// </summary>
        private int _Cve_ImpuestoRet;
        /// <summary>
        /// Numero de la cve_Pago actual -1 
        /// </summary>
        private int _Cve_Pago;
        /// <summary>
        /// Numero de la cve_PagoDocto actual -1 
        /// </summary>
        private int _Cve_PagoDocto;
        /// <summary>
        /// Numero de la cve_PagoImpuesto actual -1 
        /// </summary>
        private int _Cve_PagoImpuesto;
        /// <summary>
        /// Numero de la cve_PagoTras actual -1 
        /// </summary>
        private int _Cve_PagoTras;
        /// <summary>
        /// Numero de la cve_PagoRet actual -1 
        /// </summary>
        private int _Cve_PagoRet;
        /// <summary>
        /// Numero de la cve_Recibo actual -1 
        /// </summary>
        private int _Cve_Recibo;
        /// <summary>
        /// Numero de la cve_Bitacora actual -1
        /// </summary>
        private int _Cve_Bitacora;
        /// <summary>
        /// Numero de la cve_ComercioExteriorSAT actual -1
        /// </summary>
        private int _Cve_ComercioExteriorSAT;
        /// <summary>
        /// Numero de la cve_ComercioExteriorMercanciaSAT actual -1
        /// </summary>
        private int _Cve_ComercioExteriorMercanciaSAT;
        /// <summary>
        /// Numero de la cve_MercanciaDescripcionEspecificaSAT actual -1
        /// </summary>
        private int _Cve_MercanciaDescripcionEspecificaSAT;
        /// <summary>
        /// Numero de la cve_ImpuestoProducto actual -1 
        /// </summary>
        private int _Cve_ImpuestoProducto;
        /// <summary>
        /// Numero de la Cve_numOrden actual -1 
        /// </summary>
        private int _Cve_numOrden;
        /// <summary>
        /// Numero de la _Cve_ValesDeDespensa
        /// </summary>
        private int _Cve_ValesDeDespensa;
        /// <summary>
        /// Numero de la _Cve_ValesDeDespensaDET
        /// </summary>
        private int _Cve_ValesDeDespensaDET;
        /// <summary>
        /// Nombre de la tabla de Maestra
        /// </summary>
        private string _MaestraTableName;
        /// <summary>
        /// Nombre de la tabla de Comprobante
        /// </summary>
        private string _ComprobanteTableName;
        /// <summary>
        /// Nombre de la tabla de ComprobanteDET
        /// </summary>
        private string _ComprobanteDETTableName;
        /// <summary>
        /// Nombre de la tabla de ImpuestoTras
        /// </summary>
        private string _ImpuestoTrasTableName;
        /// <summary>
        /// Nombre de la tabla de ImpuestoRet
        /// </summary>
        private string _ImpuestoRetTableName;
        /// <summary>
        /// Nombre de la tabla de Pago
        /// </summary>
        private string _PagoTableName;
        /// <summary>
        /// Nombre de la tabla de PagoDocto
        /// </summary>
        private string _PagoDoctoTableName;
        /// <summary>
        /// Nombre de la tabla de PagoImpuesto
        /// </summary>
        private string _PagoImpuestoTableName;
        /// <summary>
        /// Nombre de la tabla de PagoTras
        /// </summary>
        private string _PagoTrasTableName;
        /// <summary>
        /// Nombre de la tabla de PagoRet
        /// </summary>
        private string _PagoRetTableName;
        /// <summary>
        /// Nombre de la tabla de Recibo
        /// </summary>
        private string _ReciboTableName;
        /// <summary>
        /// Nombre de la tabla de Bitacora
        /// </summary>
        private string _BitacoraTableName;
        /// <summary>
        /// Nombre de la tabla de ComercioExteriorSAT
        /// </summary>
        private string _ComercioExteriorSATTableName;
        /// <summary>
        /// Nombre de la tabla de ComercioExteriorMercanciaSAT
        /// </summary>
        private string _ComercioExteriorMercanciaSATTableName;
        /// <summary>
        /// Nombre de la tabla de MercanciaDescripcionEspecificaSAT
        /// </summary>
        private string _MercanciaDescripcionEspecificaSATTableName;
        /// <summary>
        /// Nombre de la tabla de ImpuestoProducto
        /// </summary>
        private string _ImpuestoProductoTableName;
        /// <summary>
        /// Nombre de la tabla de numOrden
        /// </summary>
        private string _numOrdenTableName;
        /// <summary>
        /// Nombre de la tabla de ValesDeDespensa
        /// </summary>
        private string _ValesDeDespensaTableName;
        /// <summary>
        /// Nombre de la tabla de detalle de ValesDeDespensa
        /// </summary>
        private string _ValesDeDespensaTableNameDET;
        /// <summary>
        /// Indica si la instancia es MISATIX
        /// </summary>
        private bool _IsMISATIX;
        /// <summary>
        /// Numero de la cve_EstadoDeCuentaCombustible actual
        /// </summary>
        private int _Cve_EstadoDeCuentaCombustible;
        private string _EstadoDeCuentaCombustibleTableName;

        private int _IdEstadoDeCuentaCombustible;

        private bool _IsNullEstadoDeCuentaCombustible;
        #endregion

        /// <summary>
        /// Inicializa una nueva instancia de la clase
        /// </summary>
        public CLS_SATProcess_DAL()
        { }

        #region PROPIEDADES

        /// <summary>
        /// Obtiene o establece la cadena de conexion a la base de datos
        /// </summary>
        public string ConnectionString
        {
            get { return this._connectionString; }
            set { this._connectionString = value; }
        }

        /// <summary>
        /// Contiene la lista de libros donde se guardara los resultados de los XML
        /// </summary>
        public List<SATBooks> BooksList
        {
            get { return _BookList; }
            set { _BookList = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de maestra de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdMaestra
        {
            get { return _IdMaestra; }
            set { _IdMaestra = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de Comprobante de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdComprobante
        {
            get { return _IdComprobante; }
            set { _IdComprobante = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de ImpuestoTras de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdImpuestoTras
        {
            get { return _IdImpuestoTras; }
            set { _IdImpuestoTras = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de ImpuestoRet de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdImpuestoRet
        {
            get { return _IdImpuestoRet; }
            set { _IdImpuestoRet = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de Pago de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdPago
        {
            get { return _IdPago; }
            set { _IdPago = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de PagoDocto de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdPagoDocto
        {
            get { return _IdPagoDocto; }
            set { _IdPagoDocto = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de PagoImpuesto de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdPagoImpuesto
        {
            get { return _IdPagoImpuesto; }
            set { _IdPagoImpuesto = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de PagoTras de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdPagoTras
        {
            get { return _IdPagoTras; }
            set { _IdPagoTras = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de PagoRet de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdPagoRet
        {
            get { return _IdPagoRet; }
            set { _IdPagoRet = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de Recibo de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdRecibo
        {
            get { return _IdRecibo; }
            set { _IdRecibo = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de Bitacora de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdBitacora
        {
            get { return _IdBitacora; }
            set { _IdBitacora = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de ComercioExteriorSAT de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdComercioExteriorSAT
        {
            get { return _IdComercioExteriorSAT; }
            set { _IdComercioExteriorSAT = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de ComercioExteriorMercanciaSAT de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdComercioExteriorMercanciaSAT
        {
            get { return _IdComercioExteriorMercanciaSAT; }
            set { _IdComercioExteriorMercanciaSAT = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de MercanciaDescripcionEspecificaSAT de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdMercanciaDescripcionEspecificaSAT
        {
            get { return _IdMercanciaDescripcionEspecificaSAT; }
            set { _IdMercanciaDescripcionEspecificaSAT = value; }
        }

        /// <summary>
        /// Obtiene o Establece el ID de ImpuestoProducto de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdImpuestoProducto
        {
            get { return _IdImpuestoProducto; }
            set { _IdImpuestoProducto = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de DetalleComprobante de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdDetalleComprobante
        {
            get { return _IdDetalleComprobante; }
            set { _IdDetalleComprobante = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de numOrden de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdnumOrden
        {
            get { return _IdnumOrden; }
            set { _IdnumOrden = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de ValesDeDespensa de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdValesDeDespensa
        {
            get { return _IdValesDeDespensa; }
            set { _IdValesDeDespensa = value; }
        }
        /// <summary>
        /// Obtiene o Establece el ID de ValesDeDespensa de acuerdo a la secuencia de registros actual
        /// </summary>
        public int IdValesDeDespensaDET
        {
            get { return _IdValesDeDespensaDET; }
            set { _IdValesDeDespensaDET = value; }
        }
        /// <summary>
        /// Obtiene o Establece el cve_Maestra de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_Maestra
        {
            get { return _Cve_Maestra; }
            set { _Cve_Maestra = value; }
        }

        /// <summary>
        /// Obtiene o Establece el cve_Comprobante de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_Comprobante
        {
            get { return _Cve_Comprobante; }
            set { _Cve_Comprobante = value; }
        }

        /// <summary>
        /// Obtiene o Establece el cve_ImpuestoTras de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_ImpuestoTras
        {
            get { return _Cve_ImpuestoTras; }
            set { _Cve_ImpuestoTras = value; }
        }

        /// <summary>
        /// Obtiene o Establece el cve_ImpuestoRet de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_ImpuestoRet
        {
            get { return _Cve_ImpuestoRet; }
            set { _Cve_ImpuestoRet = value; }
        }
        /// <summary>
        /// Obtiene o Establece el cve_Pago de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_Pago
        {
            get { return _Cve_Pago; }
            set { _Cve_Pago = value; }
        }
        /// <summary>
        /// Obtiene o Establece el cve_PagoDocto de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_PagoDocto
        {
            get { return _Cve_PagoDocto; }
            set { _Cve_PagoDocto = value; }
        }

        /// <summary>
        /// Obtiene o Establece el cve_PagoImpuesto de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_PagoImpuesto
        {
            get { return _Cve_PagoImpuesto; }
            set { _Cve_PagoImpuesto = value; }
        }

        /// <summary>
        /// Obtiene o Establece el cve_PagoTras de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_PagoTras
        {
            get { return _Cve_PagoTras; }
            set { _Cve_PagoTras = value; }
        }

        /// <summary>
        /// Obtiene o Establece el cve_PagoRet de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_PagoRet
        {
            get { return _Cve_PagoRet; }
            set { _Cve_PagoRet = value; }
        }
        /// <summary>
        /// Obtiene o Establece el cve_Recibo de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_Recibo
        {
            get { return _Cve_Recibo; }
            set { _Cve_Recibo = value; }
        }
        /// <summary>
        /// Obtiene o Establece el cve_Bitacora de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_Bitacora
        {
            get { return _Cve_Bitacora; }
            set { _Cve_Bitacora = value; }
        }
        /// <summary>
        /// Obtiene o Establece el cve_ComercioExteriorSAT de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_ComercioExteriorSAT
        {
            get { return _Cve_ComercioExteriorSAT; }
            set { _Cve_ComercioExteriorSAT = value; }
        }
        /// <summary>
        /// Obtiene o Establece el cve_ComercioExteriorMercanciaSAT de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_ComercioExteriorMercanciaSAT
        {
            get { return _Cve_ComercioExteriorMercanciaSAT; }
            set { _Cve_ComercioExteriorMercanciaSAT = value; }
        }

        /// <summary>
        /// Obtiene o Establece el cve_MercanciaDescripcionEspecificaSAT de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_MercanciaDescripcionEspecificaSAT
        {
            get { return _Cve_MercanciaDescripcionEspecificaSAT; }
            set { _Cve_MercanciaDescripcionEspecificaSAT = value; }
        }

        /// <summary>
        /// Obtiene o Establece el cve_ImpuestoProducto de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_ImpuestoProducto
        {
            get { return _Cve_ImpuestoProducto; }
            set { _Cve_ImpuestoProducto = value; }
        }
        /// <summary>
        /// Obtiene o Establece el cve_numOrden de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_numOrden
        {
            get { return _Cve_numOrden; }
            set { _Cve_numOrden = value; }
        }
        /// <summary>
        /// Obtiene o Establece el cve_ValesDeDespensa de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_ValesDeDespensa
        {
            get { return _Cve_ValesDeDespensa; }
            set { _Cve_ValesDeDespensa = value; }
        }
        /// <summary>
        /// Obtiene o Establece el _Cve_ValesDeDespensa de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_ValesDeDespensaDET
        {
            get { return _Cve_ValesDeDespensaDET; }
            set { _Cve_ValesDeDespensaDET = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla maestra
        /// </summary>
        public string MaestraTableName
        {
            get { return _MaestraTableName; }
            set { this._MaestraTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla Comprobante
        /// </summary>
        public string ComprobanteTableName
        {
            get { return _ComprobanteTableName; }
            set { this._ComprobanteTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla ComprobanteDET
        /// </summary>
        public string ComprobanteDETTableName
        {
            get { return _ComprobanteDETTableName; }
            set { this._ComprobanteDETTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla ImpuestoTras
        /// </summary>
        public string ImpuestoTrasTableName
        {
            get { return _ImpuestoTrasTableName; }
            set { this._ImpuestoTrasTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla ImpuestoRet
        /// </summary>
        public string ImpuestoRetTableName
        {
            get { return _ImpuestoRetTableName; }
            set { this._ImpuestoRetTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla Pago
        /// </summary>
        public string PagoTableName
        {
            get { return _PagoTableName; }
            set { this._PagoTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla PagoDocto
        /// </summary>
        public string PagoDoctoTableName
        {
            get { return _PagoDoctoTableName; }
            set { this._PagoDoctoTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla PagoImpuesto
        /// </summary>
        public string PagoImpuestoTableName
        {
            get { return _PagoImpuestoTableName; }
            set { this._PagoImpuestoTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla PagoTras
        /// </summary>
        public string PagoTrasTableName
        {
            get { return _PagoTrasTableName; }
            set { this._PagoTrasTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla PagoRet
        /// </summary>
        public string PagoRetTableName
        {
            get { return _PagoRetTableName; }
            set { this._PagoRetTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla Recibo
        /// </summary>
        public string ReciboTableName
        {
            get { return _ReciboTableName; }
            set { this._ReciboTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla Bitacora
        /// </summary>
        public string BitacoraTableName
        {
            get { return _BitacoraTableName; }
            set { this._BitacoraTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla ComercioExteriorSAT
        /// </summary>
        public string ComercioExteriorSATTableName
        {
            get { return _ComercioExteriorSATTableName; }
            set { this._ComercioExteriorSATTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla ComercioExteriorMercanciaSAT
        /// </summary>
        public string ComercioExteriorMercanciaSATTableName
        {
            get { return _ComercioExteriorMercanciaSATTableName; }
            set { this._ComercioExteriorMercanciaSATTableName = value; }
        }

        /// <summary>
        /// Obtiene o establece el nombre de la tabla MercanciaDescripcionEspecificaSAT
        /// </summary>
        public string MercanciaDescripcionEspecificaSATTableName
        {
            get { return _MercanciaDescripcionEspecificaSATTableName; }
            set { this._MercanciaDescripcionEspecificaSATTableName = value; }
        }

        /// <summary>
        /// Obtiene o establece el nombre de la tabla ImpuestoProducto
        /// </summary>
        public string ImpuestoProductoTableName
        {
            get { return _ImpuestoProductoTableName; }
            set { this._ImpuestoProductoTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla numOrden
        /// </summary>
        public string numOrdenTableName
        {
            get { return _numOrdenTableName; }
            set { this._numOrdenTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla ValesDeDespensa
        /// </summary>
        public string ValesDeDespensaTableName
        {
            get { return _ValesDeDespensaTableName; }
            set { this._ValesDeDespensaTableName = value; }
        }
        /// <summary>
        /// Obtiene o establece el nombre de la tabla Detalle de ValesDeDespensa
        /// </summary>
        public string ValesDeDespensaTableNameDET
        {
            get { return _ValesDeDespensaTableNameDET; }
            set { this._ValesDeDespensaTableNameDET = value; }
        }
        /// <summary>
        /// obtiene o establece si la instancia es MISATIX
        /// </summary>
        public bool IsMISATIX
        {
            get { return _IsMISATIX; }
            set { _IsMISATIX = value; }
        }

        /// <summary>
        /// Obtiene o Establece el cve_EstadoDeCuentaCombustible de acuerdo a la secuencia de registros actual
        /// </summary>
        public int Cve_EstadoDeCuentaCombustible
        {
            get { return _Cve_EstadoDeCuentaCombustible; }
            set { _Cve_EstadoDeCuentaCombustible = value; }
        }

        /// <summary>
        /// Obtiene o establece el nombre de la tabla EstadoDeCuentaCombustible
        /// </summary>
        public string EstadoDeCuentaCombustibleTableName
        {
            get { return _EstadoDeCuentaCombustibleTableName; }
            set { this._EstadoDeCuentaCombustibleTableName = value; }
        }


        public int IdEstadoDeCuentaCombustible
        {
            get
            {
                return _IdEstadoDeCuentaCombustible;
            }

            set
            {
                _IdEstadoDeCuentaCombustible = value;
            }
        }

        public bool IsNullEstadoDeCuentaCombustible
        {
            get
            {
                return _IsNullEstadoDeCuentaCombustible;
            }

            set
            {
                _IsNullEstadoDeCuentaCombustible = value;
            }
        }

        #endregion

        #region METODOS
        /// <summary>
        /// Obtiene el proceso por su Id
        /// </summary>
        /// <param name="Id">Id del proceso</param>
        /// <returns>Objeto del proceso o null si no existe</returns>
        public static CLS_SATProcess_Info GetEntiyObject(int Id)
        {
            DataTable dtProcess = SqlHelper.ExecuteDatatable(String.Format(@"SELECT * FROM SATProcess WHERE Id = '{0}' ", Id), CONFIG.CONN_STRING_BOOK);

            if (dtProcess != null && dtProcess.Rows.Count > 0)
            {
                return GetEntiyObject(dtProcess.Rows[0]);
            }

            return null;
        }

        /// <summary>
        /// Construye el objeto del proceso a partir de un registro
        /// </summary>
        /// <param name="rw">Registro de la tabla de procesos</param>
        /// <returns>Objeto del proceso</returns>
        public static CLS_SATProcess_Info GetEntiyObject(DataRow rw)
        {
            return new CLS_SATProcess_Info()
            {
                Id = rw["Id"] != DBNull.Value ? Convert.ToInt32(rw["Id"].ToString()) : 0,
                ProcessUser = rw["ProcessUser"] != DBNull.Value ? rw["ProcessUser"].ToString() : String.Empty,
                InitialDate = rw["InitialDate"] != DBNull.Value ? Convert.ToDateTime(rw["InitialDate"].ToString()) : DateTime.Today,
                FinalDate = rw["FinalDate"] != DBNull.Value ? Convert.ToDateTime(rw["FinalDate"].ToString()) : DateTime.Today,
                StartOn = rw["StartOn"] != DBNull.Value ? Convert.ToDateTime(rw["StartOn"].ToString()) : DateTime.Today,
                EndOn = rw["EndOn"] != DBNull.Value ? Convert.ToDateTime(rw["EndOn"].ToString()) : DateTime.Today,
                SaveInvoice = rw["SaveInvoice"] != DBNull.Value ? Convert.ToBoolean(rw["SaveInvoice"]) : false,
                SaveReceived = rw["SaveReceived"] != DBNull.Value ? Convert.ToBoolean(rw["SaveReceived"]) : false,
                Complement = rw["Complement"] != DBNull.Value ? rw["Complement"].ToString() : String.Empty,
                SearchFinished = rw["SearchFinished"] != DBNull.Value ? Convert.ToBoolean(rw["SearchFinished"]) : false,
                DownloadFinished = rw["DownloadFinished"] != DBNull.Value ? Convert.ToBoolean(rw["DownloadFinished"]) : false,
                ImportFinished = rw["ImportFinished"] != DBNull.Value ? Convert.ToBoolean(rw["ImportFinished"]) : false,
                ImportFinished2 = rw["ImportFinished2"] != DBNull.Value ? Convert.ToBoolean(rw["ImportFinished2"]) : false,
                AmountFind = rw["AmountFind"] != DBNull.Value ? Convert.ToInt32(rw["AmountFind"].ToString()) : 0,
                AmountDownload = rw["AmountDownload"] != DBNull.Value ? Convert.ToInt32(rw["AmountDownload"].ToString()) : 0,
                AmountImport = rw["AmountImport"] != DBNull.Value ? Convert.ToInt32(rw["AmountImport"].ToString()) : 0,
                Overwrite = rw["Overwrite"] != DBNull.Value ? Convert.ToBoolean(rw["Overwrite"]) : false,
                ImportClients = rw["ImportClients"] != DBNull.Value ? Convert.ToBoolean(rw["ImportClients"]) : false,
                ImportSuppliers = rw["ImportSuppliers"] != DBNull.Value ? Convert.ToBoolean(rw["ImportSuppliers"]) : false,
                ImportEmployes = rw["ImportEmployes"] != DBNull.Value ? Convert.ToBoolean(rw["ImportEmployes"]) : false,
                ImportProducts = rw["ImportProducts"] != DBNull.Value ? Convert.ToBoolean(rw["ImportProducts"]) : false,
                ImportSuplierProduct = rw["ImportSuplierProduct"] != DBNull.Value ? Convert.ToBoolean(rw["ImportSuplierProduct"]) : false,
                ImportEmployesProduct = rw["ImportEmployesProduct"] != DBNull.Value ? Convert.ToBoolean(rw["ImportEmployesProduct"]) : false,
                Cookie = rw["Cookie"] != DBNull.Value ? rw["Cookie"].ToString() : String.Empty,
                KeepFiles = rw["KeepFiles"] != DBNull.Value ? Convert.ToBoolean(rw["KeepFiles"]) : false,
                RetryImport = rw["RetryImport"] != DBNull.Value ? Convert.ToInt32(rw["RetryImport"].ToString()) : 0,
                RetryImportReceived = rw["RetryImportReceived"] != DBNull.Value ? Convert.ToInt32(rw["RetryImportReceived"].ToString()) : 0
            };
        }

        /// <summary>
        /// Determina si el proceso puede reintentar la importación
        /// </summary>
        /// <param name="id">Id del proceso</param>
        /// <returns>True | False</returns>
        public static bool CanRetryProcess(int id)
        {
            CLS_SATProcess_Info process = GetEntiyObject(id);

            if (process.SaveInvoice && process.RetryImport > 0)
            {
                return true;
            }

            if (process.SaveReceived && process.RetryImportReceived > 0)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Metodo que junta la informacion contenida en la maestra y comprobante para su entrega en la base de datos
        /// </summary>
        /// <param name="MaestraInfo">Clase MaestraInfo proveniente de la capa de libreria CFDlib</param>
        /// <param name="ComprobanteInfo">Clase ComprobanteInfo proveniente de la capa de libreria CFDlib</param>
        /// <param name="ImpuestosTrasladados">Clase List de ImpuestosTrasladosInfo para importar impuestos tambien</param>
        /// <param name="ImpuestosRetenidos">Clase List de ImpuestoRetenidosInfo </param>
        /// <param name="Pagos">List para poder extraer la informacion del complemento de pago que contiene sus derivados</param>
        /// <param name="ComercioExterior">List para poder extraer la informacion de complemento de comercio exterior</param>
        /// <param name="AddendanumOrden">CLS_AddendanumOrden_Info Para poder extraer la informacion del campo numOrden</param>
        /// <param name="ValesDeDespensa">CLS_ValesDeDespensa_Info Para poder extraer la informacion del campo ValesDeDespensaInfo</param>
        /// <param name="EstadoDeCuentaCombustible">Clase procesada de los datos de EstadoDeCuentaCombustible</param>
        /// <returns>string conteniendo el mensaje de excepcion en caso de haber una, string vacio en caso contrario</returns>
        public string BuildDataSATBooks(CLS_gMaestraInfo MaestraInfo, CLS_gComprobanteInfo ComprobanteInfo, List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados, List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos, List<CLS_PagoSATInfo> Pagos, List<CLS_ComercioExteriorSATInfo> ComercioExterior, CLS_AddendaNumOrden_Info AddendanumOrden, CLS_ValesDeDespensa_Info ValesDeDespensa, CLS_EstadoDeCuentaCombustibleInfo EstadoDeCuentaCombustible)
        {
            try
            {
                MaestraInfo.RazonSocialEmisor = MaestraInfo.RazonSocialEmisor != null ? MaestraInfo.RazonSocialEmisor : string.Empty;
                MaestraInfo.RazonSocialReceptor = MaestraInfo.RazonSocialReceptor != null ? MaestraInfo.RazonSocialReceptor : string.Empty;
                MaestraInfo.Serie = MaestraInfo.Serie != null ? MaestraInfo.Serie : string.Empty;
                MaestraInfo.Folio = MaestraInfo.Folio != null ? MaestraInfo.Folio : string.Empty;

                MaestraInfo.Informacion = MaestraInfo.Informacion != null ? MaestraInfo.Informacion : string.Empty;
                MaestraInfo.AcuseCancelado = !(string.IsNullOrEmpty(MaestraInfo.AcuseCancelado)) ? MaestraInfo.AcuseCancelado : string.Empty;
                MaestraInfo.ClaveNomina = MaestraInfo.ClaveNomina != null ? MaestraInfo.ClaveNomina : string.Empty;
                MaestraInfo.TipoNomina = MaestraInfo.TipoNomina != null ? MaestraInfo.TipoNomina : string.Empty;
                MaestraInfo.PeriodicidadPago = MaestraInfo.PeriodicidadPago != null ? MaestraInfo.PeriodicidadPago : string.Empty;

                if (Pagos.Count > 0)
                {
                    MaestraInfo.FechaPago = Convert.ToDateTime(Pagos[0].FechaPago);

                    MaestraInfo.MontoPago = !string.IsNullOrEmpty(Pagos[0].Monto) ? Convert.ToDecimal(Pagos[0].Monto) : Decimal.Zero;
                }
                string tmpFechaPago = MaestraInfo.FechaPago.ToString(GlobalClass.FMT_DATE);

                //Informacion maestra
                DataRow MaestraRow = _BookList.Find(p => p.BookName == "gMaestra").DataContent.NewRow();
                MaestraRow["Cve_Maestra"] = Cve_Maestra;
                MaestraRow["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                MaestraRow["Iniciales"] = gUsuario.Iniciales;
                MaestraRow["Anexo24"] = 0;
                MaestraRow["Copia"] = 0;
                MaestraRow["Cancelado"] = 1;
                MaestraRow["IdMaestra"] = IdMaestra;
                MaestraRow["uuid"] = MaestraInfo.uuid;
                MaestraRow["FechaTimbrado"] = MaestraInfo.FechaTimbrado.ToString(GlobalClass.FMT_DATE);
                MaestraRow["Fecha"] = MaestraInfo.FechaFacturacion.ToString(GlobalClass.FMT_DATE);
                MaestraRow["Serie"] = StringLimit(MaestraInfo.Serie, 100);
                MaestraRow["Folio"] = StringLimit(MaestraInfo.Folio, 100);
                MaestraRow["Origen"] = StringLimit(Funciones.sqlEscape(MaestraInfo.Origen), 100);
                MaestraRow["TipodeComprobante"] = Funciones.sqlEscape(MaestraInfo.TipoComprobante);
                MaestraRow["AgrupacionID"] = MaestraInfo.AgrupacionId;
                MaestraRow["RFCEmisor"] = StringLimit(Funciones.sqlEscape(MaestraInfo.RFCEmisor), 300);
                MaestraRow["RazonSocialEmisor"] = StringLimit(MaestraInfo.RazonSocialEmisor, 500);
                MaestraRow["RFCReceptor"] = StringLimit(Funciones.sqlEscape(MaestraInfo.RFCReceptor), 300);
                MaestraRow["RazonSocialReceptor"] = StringLimit(MaestraInfo.RazonSocialReceptor, 500);
                MaestraRow["Subtotal"] = MaestraInfo.Subtotal;
                MaestraRow["Descuento"] = MaestraInfo.Descuento;
                MaestraRow["Iva"] = MaestraInfo.Iva;
                MaestraRow["ISHPorcentaje"] = MaestraInfo.ISHPorcentaje;
                MaestraRow["ISHImporte"] = MaestraInfo.ISHImporte;
                MaestraRow["Total"] = MaestraInfo.Total;
                MaestraRow["Moneda"] = StringLimit(Funciones.sqlEscape(MaestraInfo.Moneda), 500);
                MaestraRow["TipoDeCambio"] = MaestraInfo.TipoDeCambio;
                MaestraRow["Año"] = MaestraInfo.Año;
                MaestraRow["Mes"] = MaestraInfo.Mes;
                MaestraRow["ClaveNomina"] = StringLimit(Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)), 300);
                MaestraRow["TipoNomina"] = StringLimit(Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)), 300);
                MaestraRow["PeriodicidadPago"] = StringLimit(Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)), 300);
                if (MaestraInfo.FechaPago.Year > 1)
                {
                    MaestraRow["FechaPago"] = tmpFechaPago;
                }
                MaestraRow["Cancelado1"] = (MaestraInfo.Cancelado) ? "1" : "0";
                MaestraRow["Informacion"] = Funciones.sqlEscape(MaestraInfo.Informacion);
                MaestraRow["Valido"] = (MaestraInfo.IsValid) ? "1" : "0";
                //Guardamos el XML cuando el UUID tiene la longitud completa
                if (MaestraInfo.uuid.Length == 36)
                {
                    MaestraRow["XML"] = MaestraInfo.XML;
                }
                MaestraRow["IdPDF"] = MaestraInfo.IdPDF;
                MaestraRow["CanceladoContabilizado"] = (MaestraInfo.CanceladoContabilizado) ? "1" : "0";
                MaestraRow["AcuseCancelado"] = Funciones.sqlEscape(MaestraInfo.AcuseCancelado.Replace("'", @"''"));
                MaestraRow["VersionCFDI"] = MaestraInfo.VersionCFDI;
                MaestraRow["FormaDePago"] = MaestraInfo.FormaDePago;
                MaestraRow["MetodoDePago"] = MaestraInfo.MetodoDePago;
                MaestraRow["MontoPago"] = MaestraInfo.MontoPago;
                MaestraRow["LugarExpedicion"] = MaestraInfo.LugarExpedicion;
                _BookList.Find(p => p.BookName == "gMaestra").DataContent.Rows.Add(MaestraRow);

                //Información de comprobante
                DataRow ComprobanteDetailsRow = _BookList.Find(p => p.BookName == "gComprobante").DataContent.NewRow();
                ComprobanteDetailsRow["Cve_Comprobante"] = Cve_Comprobante;
                ComprobanteDetailsRow["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                ComprobanteDetailsRow["Iniciales"] = gUsuario.Iniciales;
                ComprobanteDetailsRow["Anexo24"] = 0;
                ComprobanteDetailsRow["Copia"] = 0;
                ComprobanteDetailsRow["Cancelado"] = 1;
                ComprobanteDetailsRow["IdComprobante"] = IdComprobante;
                ComprobanteDetailsRow["IdMaestra"] = IdMaestra;
                ComprobanteDetailsRow["UUID"] = Funciones.sqlEscape(ComprobanteInfo.UUID);
                ComprobanteDetailsRow["Serie"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.Serie), 255);
                ComprobanteDetailsRow["Folio"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.Folio), 255);
                ComprobanteDetailsRow["FechaTimbrado"] = ComprobanteInfo.FechaTimbrado;
                ComprobanteDetailsRow["EmisorRFC"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorRFC), 500);
                ComprobanteDetailsRow["EmisorRazonSocial"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial), 500);
                ComprobanteDetailsRow["EmisorCalle"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorCalle), 500);
                ComprobanteDetailsRow["EmisorCodigoPostal"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorCodigoPostal), 300);
                ComprobanteDetailsRow["EmisorColonia"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorColonia), 500);
                ComprobanteDetailsRow["EmisorEstado"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorEstado), 500);
                ComprobanteDetailsRow["EmisorMunicipio"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio), 500);
                ComprobanteDetailsRow["EmisorNoExterior"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior), 500);
                ComprobanteDetailsRow["EmisorPais"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorPais), 500);
                ComprobanteDetailsRow["ReceptorRFC"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC), 500);
                ComprobanteDetailsRow["ReceptorRazonSocial"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial), 500);
                ComprobanteDetailsRow["ReceptorCalle"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle), 500);
                ComprobanteDetailsRow["ReceptorCodigoPostal"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorCodigoPostal), 500);
                ComprobanteDetailsRow["ReceptorColonia"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia), 500);
                ComprobanteDetailsRow["ReceptorEstado"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado), 500);
                ComprobanteDetailsRow["ReceptorMunicipio"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio), 500);
                ComprobanteDetailsRow["ReceptorNoExterior"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior), 500);
                ComprobanteDetailsRow["ReceptorPais"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorPais), 500);
                ComprobanteDetailsRow["Subtotal"] = ComprobanteInfo.Subtotal;
                ComprobanteDetailsRow["Descuento"] = ComprobanteInfo.Descuento;
                ComprobanteDetailsRow["Iva"] = ComprobanteInfo.Iva;
                ComprobanteDetailsRow["Total"] = ComprobanteInfo.Total;
                ComprobanteDetailsRow["FormaDePago"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.FormaDePago), 500);
                ComprobanteDetailsRow["Confirmacion"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.Confirmacion), 255);
                ComprobanteDetailsRow["CfdiRelacionadoTipoRelacion"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion), 255);
                ComprobanteDetailsRow["CfdiRelacionadoUUID"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID), 4000);
                ComprobanteDetailsRow["ReceptorResidenciafiscal"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal), 255);
                ComprobanteDetailsRow["ReceptorNumregidtrib"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib), 255);
                ComprobanteDetailsRow["ReceptorUsoCFDI"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI), 255);
                ComprobanteDetailsRow["SelloCFD"] = Funciones.sqlEscape(ComprobanteInfo.SelloCFD);
                ComprobanteDetailsRow["SelloSAT"] = Funciones.sqlEscape(ComprobanteInfo.SelloSAT);
                ComprobanteDetailsRow["NoCertificadoSAT"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT), 500);
                ComprobanteDetailsRow["CantidadConLetra"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra), 500);
                ComprobanteDetailsRow["CondicionesDePago"] = StringLimit(Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago), 255);
                _BookList.Find(p => p.BookName == "gComprobante").DataContent.Rows.Add(ComprobanteDetailsRow);

                //Informacion de Concepto de Factura
                if (ComprobanteInfo.Detalle != null)
                {
                    if (ComprobanteInfo.Detalle.Count > 0)
                    {
                        foreach (CLS_gComprobanteDetalleInfo Detalle in ComprobanteInfo.Detalle)
                        {
                            DataRow ComprobanteDET = _BookList.Find(p => p.BookName == "gComprobanteDET").DataContent.NewRow();
                            ComprobanteDET["IdComprobante"] = IdComprobante;
                            ComprobanteDET["Cve_Comprobante"] = Cve_Comprobante;
                            ComprobanteDET["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                            ComprobanteDET["Iniciales"] = gUsuario.Iniciales;
                            ComprobanteDET["iCantidad"] = 1;
                            ComprobanteDET["IdDetalleComprobante"] = IdDetalleComprobante;
                            ComprobanteDET["Cantidad"] = Detalle.Cantidad;
                            ComprobanteDET["Descripcion"] = StringLimit(Funciones.sqlEscape(Detalle.Descripcion), 500);
                            ComprobanteDET["Importe"] = Detalle.Importe;
                            ComprobanteDET["NoIdentificacion"] = StringLimit(Funciones.sqlEscape(Detalle.NoIdentificacion), 500);
                            ComprobanteDET["Unidad"] = StringLimit(Funciones.sqlEscape(Detalle.Unidad), 500);
                            ComprobanteDET["valorUnitario"] = Detalle.valorUnitario;
                            ComprobanteDET["Clave"] = StringLimit(Funciones.sqlEscape(Detalle.Clave), 500);
                            ComprobanteDET["ClaveProdServ"] = StringLimit(Funciones.sqlEscape(Detalle.ClaveProdServ), 500);
                            ComprobanteDET["ClaveUnidad"] = StringLimit(Funciones.sqlEscape(Detalle.ClaveUnidad), 500);
                            ComprobanteDET["DescuentoC"] = Detalle.DescuentoC;
                            ComprobanteDET["Tras_Base"] = Detalle.Tras_Base;
                            ComprobanteDET["Tras_Impuesto"] = StringLimit(Funciones.sqlEscape(Detalle.Tras_Impuesto), 500);
                            ComprobanteDET["Tras_TipoFactor"] = StringLimit(Funciones.sqlEscape(Detalle.Tras_TipoFactor), 500);
                            ComprobanteDET["Tras_TasaoCuota"] = Detalle.Tras_TasaoCuota;
                            ComprobanteDET["Tras_Importe"] = Detalle.Tras_Importe;
                            ComprobanteDET["Tras_Iva"] = Detalle.Tras_Iva;
                            ComprobanteDET["Tras_IEPS"] = Detalle.Tras_IEPS;
                            ComprobanteDET["Ret_Base"] = Detalle.Ret_Base;
                            ComprobanteDET["Ret_Impuesto"] = StringLimit(Funciones.sqlEscape(Detalle.Ret_Impuesto), 500);
                            ComprobanteDET["Ret_TipoFactor"] = StringLimit(Funciones.sqlEscape(Detalle.Ret_TipoFactor), 500);
                            ComprobanteDET["Ret_TasaoCuota"] = Detalle.Ret_TasaoCuota;
                            ComprobanteDET["Ret_Importe"] = Detalle.Ret_Importe;


                            if (Detalle.Impuesto != null)
                            {
                                if (Detalle.Impuesto.Count > 0)
                                {
                                    foreach (CLS_ImpuestoProducto_Info impuesto in Detalle.Impuesto)
                                    {
                                        DataRow rwImpuestoProducto = _BookList.Find(p => p.BookName == "ImpuestoProducto").DataContent.NewRow();
                                        rwImpuestoProducto["Cve_ImpuestoProducto"] = Cve_ImpuestoProducto;
                                        rwImpuestoProducto["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                                        rwImpuestoProducto["Iniciales"] = gUsuario.Iniciales;
                                        rwImpuestoProducto["Cancelado"] = 1;
                                        rwImpuestoProducto["Anexo24"] = 0;
                                        rwImpuestoProducto["Copia"] = 0;
                                        rwImpuestoProducto["IdImpuestoProducto"] = IdImpuestoProducto;
                                        rwImpuestoProducto["IdDetalleComprobante"] = IdDetalleComprobante;
                                        rwImpuestoProducto["Base"] = impuesto.Base;
                                        rwImpuestoProducto["Importe"] = impuesto.Importe;
                                        rwImpuestoProducto["Impuesto"] = impuesto.Impuesto;
                                        rwImpuestoProducto["TasaOCuota"] = impuesto.TasaOCuota;
                                        rwImpuestoProducto["Tipo"] = impuesto.Tipo;
                                        rwImpuestoProducto["TipoFactor"] = impuesto.TipoFactor;
                                        _BookList.Find(p => p.BookName == "ImpuestoProducto").DataContent.Rows.Add(rwImpuestoProducto);
                                        //Incrementa en 1 para preparar siguiente registro
                                        IdImpuestoProducto++;
                                    }
                                }
                            }

                            _BookList.Find(p => p.BookName == "gComprobanteDET").DataContent.Rows.Add(ComprobanteDET);
                            //Incrementa en 1 para preparar siguiente registro
                            IdDetalleComprobante++;
                        }
                    }
                }

                //Información impuestos trasladados
                foreach (CLS_ImpuestosTrasladosInfo TranferRede in ImpuestosTrasladados)
                {
                    DataRow ImpuestosTrasladosRow = _BookList.Find(p => p.BookName == "ImpuestoTras").DataContent.NewRow();
                    ImpuestosTrasladosRow["IdImpuestoTras"] = IdImpuestoTras;
                    ImpuestosTrasladosRow["IdMaestra"] = IdMaestra;
                    ImpuestosTrasladosRow["Cve_ImpuestoTras"] = Cve_ImpuestoTras;
                    ImpuestosTrasladosRow["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                    ImpuestosTrasladosRow["Iniciales"] = gUsuario.Iniciales;
                    ImpuestosTrasladosRow["Anexo24"] = 0;
                    ImpuestosTrasladosRow["Copia"] = 0;
                    ImpuestosTrasladosRow["Cancelado"] = 1;
                    ImpuestosTrasladosRow["Impuesto"] = StringLimit(Funciones.sqlEscape(TranferRede.impuesto), 250);
                    ImpuestosTrasladosRow["Tasa"] = TranferRede.tasa;
                    ImpuestosTrasladosRow["Importe"] = TranferRede.importe;
                    _BookList.Find(p => p.BookName == "ImpuestoTras").DataContent.Rows.Add(ImpuestosTrasladosRow);
                    //Incrementa en 1 para preparar siguiente registro
                    IdImpuestoTras++;
                }

                //Información impuestos retenidos
                foreach (CLS_ImpuestosRetencionesInfo WithholdRede in ImpuestosRetenidos)
                {
                    DataRow ImpuestosRetenidosRow = _BookList.Find(p => p.BookName == "ImpuestoRet").DataContent.NewRow();
                    ImpuestosRetenidosRow["IdImpuestoRet"] = IdImpuestoRet;
                    ImpuestosRetenidosRow["IdMaestra"] = IdMaestra;
                    ImpuestosRetenidosRow["Cve_ImpuestoRet"] = Cve_ImpuestoRet;
                    ImpuestosRetenidosRow["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                    ImpuestosRetenidosRow["Iniciales"] = gUsuario.Iniciales;
                    ImpuestosRetenidosRow["Anexo24"] = 0;
                    ImpuestosRetenidosRow["Copia"] = 0;
                    ImpuestosRetenidosRow["Cancelado"] = 1;
                    ImpuestosRetenidosRow["Impuesto"] = StringLimit(Funciones.sqlEscape(WithholdRede.impuesto), 250);
                    ImpuestosRetenidosRow["Importe"] = WithholdRede.importe;
                    _BookList.Find(p => p.BookName == "ImpuestoRet").DataContent.Rows.Add(ImpuestosRetenidosRow);
                    //Incrementa en 1 para preparar siguiente registro
                    IdImpuestoRet++;
                }

                if (Pagos.Count > 0)
                {
                    foreach (CLS_PagoSATInfo SatPayment in Pagos)
                    {
                        DataRow PagosSAT = _BookList.Find(p => p.BookName == "Pago").DataContent.NewRow();
                        PagosSAT["IdPago"] = IdPago;
                        PagosSAT["IdMaestra"] = IdMaestra;
                        PagosSAT["Cve_Pago"] = Cve_Pago;
                        PagosSAT["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                        PagosSAT["Iniciales"] = gUsuario.Iniciales;
                        PagosSAT["Anexo24"] = 0;
                        PagosSAT["Copia"] = 0;
                        PagosSAT["Cancelado"] = 1;
                        PagosSAT["CadPago"] = Funciones.sqlEscape(SatPayment.CadPago);
                        PagosSAT["CertPago"] = StringLimit(Funciones.sqlEscape(SatPayment.CertPago), 500);
                        PagosSAT["CtaBeneficiario"] = StringLimit(Funciones.sqlEscape(SatPayment.CtaBeneficiario), 50);
                        PagosSAT["CtaOrdenante"] = StringLimit(Funciones.sqlEscape(SatPayment.CtaOrdenante), 50);
                        PagosSAT["FechaPago"] = Funciones.sqlEscape(SatPayment.FechaPago);
                        PagosSAT["FormaDePagoP"] = StringLimit(Funciones.sqlEscape(SatPayment.FormaDePagoP), 50);
                        PagosSAT["MonedaP"] = StringLimit(Funciones.sqlEscape(SatPayment.MonedaP), 50);
                        PagosSAT["Monto"] = StringLimit(Funciones.sqlEscape(SatPayment.Monto), 50);
                        PagosSAT["NomBancoOrdExt"] = StringLimit(Funciones.sqlEscape(SatPayment.NomBancoOrdExt), 300);
                        PagosSAT["NumOperacion"] = StringLimit(Funciones.sqlEscape(SatPayment.NumOperacion), 100);
                        PagosSAT["RFC"] = StringLimit(Funciones.sqlEscape(SatPayment.RFC), 50);
                        PagosSAT["RfcEmisorCtaBen"] = StringLimit(Funciones.sqlEscape(SatPayment.RfcEmisorCtaBen), 50);
                        PagosSAT["RfcEmisorCtaOrd"] = StringLimit(Funciones.sqlEscape(SatPayment.RfcEmisorCtaOrd), 50);
                        PagosSAT["SelloPago"] = StringLimit(Funciones.sqlEscape(SatPayment.SelloPago), 500);
                        PagosSAT["TipoCadPago"] = StringLimit(Funciones.sqlEscape(SatPayment.TipoCadPago), 50);
                        PagosSAT["TipoCambioP"] = StringLimit(Funciones.sqlEscape(SatPayment.TipoCambioP), 50);
                        _BookList.Find(p => p.BookName == "Pago").DataContent.Rows.Add(PagosSAT);
                        IdPago++;

                        foreach (CLS_DoctoRelacionadoSATInfo SatRelatedID in SatPayment.Documentos)
                        {
                            DataRow PagosDoctoRelacionados = _BookList.Find(p => p.BookName == "PagoDocto").DataContent.NewRow();
                            PagosDoctoRelacionados["IdPagoDocto"] = IdPagoDocto;
                            PagosDoctoRelacionados["IdPago"] = (IdPago - 1);
                            PagosDoctoRelacionados["Cve_PagoDocto"] = Cve_PagoDocto;
                            PagosDoctoRelacionados["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                            PagosDoctoRelacionados["Iniciales"] = gUsuario.Iniciales;
                            PagosDoctoRelacionados["Anexo24"] = 0;
                            PagosDoctoRelacionados["Copia"] = 0;
                            PagosDoctoRelacionados["Cancelado"] = 1;
                            PagosDoctoRelacionados["Folio"] = StringLimit(Funciones.sqlEscape(SatRelatedID.Folio), 50);
                            PagosDoctoRelacionados["IdDocumento"] = StringLimit(Funciones.sqlEscape(SatRelatedID.IdDocumento), 50);
                            PagosDoctoRelacionados["ImpPagado"] = StringLimit(Funciones.sqlEscape(SatRelatedID.ImpPagado), 50);
                            PagosDoctoRelacionados["ImpSaldoAnt"] = StringLimit(Funciones.sqlEscape(SatRelatedID.ImpSaldoAnt), 50);
                            PagosDoctoRelacionados["ImpSaldoInsoluto"] = StringLimit(Funciones.sqlEscape(SatRelatedID.ImpSaldoInsoluto), 50);
                            PagosDoctoRelacionados["MetodoDePagoDR"] = StringLimit(Funciones.sqlEscape(SatRelatedID.MetodoDePagoDR), 50);
                            PagosDoctoRelacionados["MonedaDR"] = StringLimit(Funciones.sqlEscape(SatRelatedID.MonedaDR), 50);
                            PagosDoctoRelacionados["NumParcialidad"] = StringLimit(Funciones.sqlEscape(SatRelatedID.NumParcialidad), 50);
                            PagosDoctoRelacionados["Serie"] = StringLimit(Funciones.sqlEscape(SatRelatedID.Serie), 50);
                            PagosDoctoRelacionados["TipoCambioDR"] = StringLimit(Funciones.sqlEscape(SatRelatedID.TipoCambioDR), 50);
                            _BookList.Find(p => p.BookName == "PagoDocto").DataContent.Rows.Add(PagosDoctoRelacionados);
                            IdPagoDocto++;
                        }

                        if (SatPayment.Impuestos != null)
                        {
                            //Información Pago 1.0 de Impuestos en detalles
                            foreach (CLS_ImpuestosSATInfo SatTax in SatPayment.Impuestos)
                            {
                                DataRow PagosImpuestos = _BookList.Find(p => p.BookName == "PagoImpuesto").DataContent.NewRow();
                                PagosImpuestos["IdPagoImpuesto"] = IdPagoImpuesto;
                                PagosImpuestos["IdPago"] = (IdPago - 1);
                                PagosImpuestos["Cve_PagoImpuesto"] = Cve_PagoImpuesto;
                                PagosImpuestos["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                                PagosImpuestos["Iniciales"] = gUsuario.Iniciales;
                                PagosImpuestos["Anexo24"] = 0;
                                PagosImpuestos["Copia"] = 0;
                                PagosImpuestos["Cancelado"] = 1;
                                PagosImpuestos["TotalImpuestosRetenidos"] = Funciones.sqlEscape(SatTax.TotalImpuestosRetenidos);
                                PagosImpuestos["TotalImpuestosTrasladados"] = Funciones.sqlEscape(SatTax.TotalImpuestosTrasladados);
                                _BookList.Find(p => p.BookName == "PagoImpuesto").DataContent.Rows.Add(PagosImpuestos);
                                //Incrementa en 1 para preparar siguiente registro
                                IdPagoImpuesto++;

                                foreach (CLS_RetencionSATInfo SatRetention in SatTax.Retenciones)
                                {
                                    DataRow PagosRetenciones = _BookList.Find(p => p.BookName == "PagoRet").DataContent.NewRow();
                                    PagosRetenciones["IdImpuestoRet"] = IdPagoRet;
                                    PagosRetenciones["IdPagoImpuesto"] = (IdPagoImpuesto - 1);
                                    PagosRetenciones["Cve_PagoRet"] = Cve_PagoRet;
                                    PagosRetenciones["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                                    PagosRetenciones["Iniciales"] = gUsuario.Iniciales;
                                    PagosRetenciones["Anexo24"] = 0;
                                    PagosRetenciones["Copia"] = 0;
                                    PagosRetenciones["Cancelado"] = 1;
                                    PagosRetenciones["Importe"] = Funciones.sqlEscape(SatRetention.Importe);
                                    PagosRetenciones["Impuesto"] = Funciones.sqlEscape(SatRetention.Impuesto);
                                    _BookList.Find(p => p.BookName == "PagoRet").DataContent.Rows.Add(PagosRetenciones);
                                    IdPagoRet++;
                                }
                                foreach (CLS_TrasladoSATInfo SatTransfer in SatTax.Traslados)
                                {
                                    DataRow PagosTraslados = _BookList.Find(p => p.BookName == "PagoTras").DataContent.NewRow();
                                    PagosTraslados["IdImpuestoTras"] = IdPagoTras;
                                    PagosTraslados["IdPagoImpuesto"] = (IdPagoImpuesto - 1);
                                    PagosTraslados["Cve_PagoTras"] = Cve_PagoTras;
                                    PagosTraslados["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                                    PagosTraslados["Iniciales"] = gUsuario.Iniciales;
                                    PagosTraslados["Anexo24"] = 0;
                                    PagosTraslados["Copia"] = 0;
                                    PagosTraslados["Cancelado"] = 1;
                                    PagosTraslados["Importe"] = Funciones.sqlEscape(SatTransfer.Importe);
                                    PagosTraslados["Impuesto"] = Funciones.sqlEscape(SatTransfer.Impuesto);
                                    PagosTraslados["TasaOCuota"] = Funciones.sqlEscape(SatTransfer.TasaOCuota);
                                    PagosTraslados["TipoFactor"] = Funciones.sqlEscape(SatTransfer.TipoFactor);
                                    _BookList.Find(p => p.BookName == "PagoTras").DataContent.Rows.Add(PagosTraslados);
                                    IdPagoTras++;
                                }
                            }
                        }

                    }
                }

                if (ComercioExterior != null)
                {
                    if (ComercioExterior.Count > 0)
                    {
                        foreach (CLS_ComercioExteriorSATInfo SatComerExt in ComercioExterior)
                        {
                            DataRow ComEx = _BookList.Find(p => p.BookName == "ComercioExteriorSAT").DataContent.NewRow();
                            ComEx["IdComercioExteriorSAT"] = IdComercioExteriorSAT;
                            ComEx["IdMaestra"] = IdMaestra;
                            ComEx["Cve_ComercioExteriorSAT"] = Cve_ComercioExteriorSAT;
                            ComEx["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                            ComEx["Iniciales"] = gUsuario.Iniciales;
                            ComEx["Anexo24"] = 0;
                            ComEx["Copia"] = 0;
                            ComEx["Cancelado"] = 1;
                            ComEx["Version"] = Funciones.sqlEscape(SatComerExt.Version);
                            ComEx["TipoOperacion"] = Funciones.sqlEscape(SatComerExt.TipoOperacion);
                            ComEx["ClaveDePedimento"] = Funciones.sqlEscape(SatComerExt.ClaveDePedimento);
                            ComEx["NumCertificadoOrigen"] = Funciones.sqlEscape(SatComerExt.NumCertificadoOrigen);
                            ComEx["NumeroExportadorConfiable"] = Funciones.sqlEscape(SatComerExt.NumeroExportadorConfiable);
                            ComEx["Incoterm"] = Funciones.sqlEscape(SatComerExt.Incoterm);
                            ComEx["MotivoTraslado"] = Funciones.sqlEscape(SatComerExt.MotivoTraslado);
                            ComEx["CertificadoOrigen"] = (SatComerExt.CertificadoOrigen != null ? SatComerExt.CertificadoOrigen : 0);
                            ComEx["Subdivision"] = (SatComerExt.Subdivision != null ? SatComerExt.Subdivision : 0); 
                            ComEx["TipoCambioUSD"] = (SatComerExt.TipoCambioUSD != 0M ? SatComerExt.TipoCambioUSD : 1M);
                            ComEx["TotalUSD"] = (SatComerExt.TotalUSD != 0M ? SatComerExt.TotalUSD : 0M);
                            ComEx["Observaciones"] = Funciones.sqlEscape(SatComerExt.Observaciones);
                            ComEx["NumRegIdTribPropietario"] = Funciones.sqlEscape(SatComerExt.Propietario.NumRegIdTrib);
                            ComEx["ResidenciaFiscalPropietario"] = Funciones.sqlEscape(SatComerExt.Propietario.ResidenciaFiscal);
                            //Datos del emisor
                            ComEx["EmisorCurp"] = Funciones.sqlEscape(SatComerExt.Emisor.Curp);
                            ComEx["EmisorCalle"] = Funciones.sqlEscape(SatComerExt.Emisor.Domicilio.Calle);
                            ComEx["EmisorNoExterior"] = Funciones.sqlEscape(SatComerExt.Emisor.Domicilio.NumeroExterior);
                            ComEx["EmisorNoInterior"] = Funciones.sqlEscape(SatComerExt.Emisor.Domicilio.NumeroInterior);
                            ComEx["EmisorColonia"] = Funciones.sqlEscape(SatComerExt.Emisor.Domicilio.Colonia);
                            ComEx["EmisorLocalidad"] = Funciones.sqlEscape(SatComerExt.Emisor.Domicilio.Localidad);
                            ComEx["EmisorReferencia"] = Funciones.sqlEscape(SatComerExt.Emisor.Domicilio.Referencia);
                            ComEx["EmisorMunicipio"] = Funciones.sqlEscape(SatComerExt.Emisor.Domicilio.Municipio);
                            ComEx["EmisorEstado"] = Funciones.sqlEscape(SatComerExt.Emisor.Domicilio.Estado);
                            ComEx["EmisorPais"] = Funciones.sqlEscape(SatComerExt.Emisor.Domicilio.Pais);
                            ComEx["EmisorCodigoPostal"] = Funciones.sqlEscape(SatComerExt.Emisor.Domicilio.CodigoPostal);
                            //Datos del receptor
                            ComEx["DestinatarioCurp"] = Funciones.sqlEscape(SatComerExt.Receptor.Curp);
                            ComEx["NumRegIdTribDestinatario"] = Funciones.sqlEscape(SatComerExt.Receptor.NumRegIdTrib);
                            ComEx["DomicilioCalle"] = Funciones.sqlEscape(SatComerExt.Receptor.Domicilio.Calle);
                            ComEx["DomicilioNoExterior"] = Funciones.sqlEscape(SatComerExt.Receptor.Domicilio.NumeroExterior);
                            ComEx["DomicilioNoInterior"] = Funciones.sqlEscape(SatComerExt.Receptor.Domicilio.NumeroInterior);
                            ComEx["DomicilioColonia"] = Funciones.sqlEscape(SatComerExt.Receptor.Domicilio.Colonia);
                            ComEx["DomicilioLocalidad"] = Funciones.sqlEscape(SatComerExt.Receptor.Domicilio.Localidad);
                            ComEx["DomicilioReferencia"] = Funciones.sqlEscape(SatComerExt.Receptor.Domicilio.Referencia);
                            ComEx["DomicilioMunicipio"] = Funciones.sqlEscape(SatComerExt.Receptor.Domicilio.Municipio);
                            ComEx["DomicilioEstado"] = Funciones.sqlEscape(SatComerExt.Receptor.Domicilio.Estado);
                            ComEx["DomicilioPais"] = Funciones.sqlEscape(SatComerExt.Receptor.Domicilio.Pais);
                            ComEx["DomicilioCodigoPostal"] = Funciones.sqlEscape(SatComerExt.Receptor.Domicilio.CodigoPostal);

                            //Datos del destinatario
                            ComEx["Destinatario2CURP"] = Funciones.sqlEscape(SatComerExt.Destinatario.Curp);
                            ComEx["Destinatario2NumRegIdTrib"] = Funciones.sqlEscape(SatComerExt.Destinatario.NumRegIdTrib);
                            ComEx["Destinatario2RFC"] = Funciones.sqlEscape(SatComerExt.Destinatario.Rfc);
                            ComEx["Destinatario2Nombre"] = Funciones.sqlEscape(SatComerExt.Destinatario.Nombre);
                            ComEx["Destinatario2DomCalle"] = Funciones.sqlEscape(SatComerExt.Destinatario.Domicilio.Calle);
                            ComEx["Destinatario2NoExterior"] = Funciones.sqlEscape(SatComerExt.Destinatario.Domicilio.NumeroExterior);
                            ComEx["Destinatario2NoInterior"] = Funciones.sqlEscape(SatComerExt.Destinatario.Domicilio.NumeroInterior);
                            ComEx["Destinatario2Col"] = Funciones.sqlEscape(SatComerExt.Destinatario.Domicilio.Colonia);
                            ComEx["Destinatario2Loc"] = Funciones.sqlEscape(SatComerExt.Destinatario.Domicilio.Localidad);
                            ComEx["Destinatario2Ref"] = Funciones.sqlEscape(SatComerExt.Destinatario.Domicilio.Referencia);
                            ComEx["Destinatario2Mun"] = Funciones.sqlEscape(SatComerExt.Destinatario.Domicilio.Municipio);
                            ComEx["Destinatario2Edo"] = Funciones.sqlEscape(SatComerExt.Destinatario.Domicilio.Estado);
                            ComEx["Destinatario2Pais"] = Funciones.sqlEscape(SatComerExt.Destinatario.Domicilio.Pais);
                            ComEx["Destinatario2CP"] = Funciones.sqlEscape(SatComerExt.Destinatario.Domicilio.CodigoPostal);
                            _BookList.Find(p => p.BookName == "ComercioExteriorSAT").DataContent.Rows.Add(ComEx);
                            IdComercioExteriorSAT++;

                            foreach (CLS_MercanciaSATInfo Mercancia in SatComerExt.Mercancias)
                            {
                                DataRow Merc = _BookList.Find(p => p.BookName == "ComercioExteriorMercanciaSAT").DataContent.NewRow();
                                Merc["IdComercioExteriorMercanciaSAT"] = (IdComercioExteriorMercanciaSAT);
                                Merc["IdComercioExteriorSAT"] = (IdComercioExteriorSAT - 1);
                                Merc["Cve_ComercioExteriorMercanciaSAT"] = Cve_ComercioExteriorMercanciaSAT;
                                Merc["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                                Merc["Iniciales"] = gUsuario.Iniciales;
                                Merc["Anexo24"] = 0;
                                Merc["Copia"] = 0;
                                Merc["Cancelado"] = 1;
                                Merc["NoIdentificacion"] = Funciones.sqlEscape(Mercancia.NoIdentificacion);
                                Merc["FraccionArancelaria"] = Funciones.sqlEscape(Mercancia.FraccionArancelaria);
                                Merc["UnidadAduana"] = Funciones.sqlEscape(Mercancia.UnidadAduana);
                                Merc["CantidadAduana"] = Mercancia.CantidadAduana;
                                Merc["ValorUnitarioAduana"] = Mercancia.ValorUnitarioAduana;
                                Merc["ValorDolares"] = Mercancia.ValorDolares;
                                _BookList.Find(p => p.BookName == "ComercioExteriorMercanciaSAT").DataContent.Rows.Add(Merc);
                                IdComercioExteriorMercanciaSAT++;

                                foreach (CLS_DescipcionEspecificaSATInfo DescripcionEspecifica in Mercancia.DescripcionesEspecificas)
                                {
                                    DataRow DescEspecifica = _BookList.Find(p => p.BookName == "MercanciaDescripcionEspecificaSAT").DataContent.NewRow();
                                    DescEspecifica["IdMercanciaDescripcionEspecificaSAT"] = IdMercanciaDescripcionEspecificaSAT;
                                    DescEspecifica["IdComercioExteriorMercanciaSAT"] = IdComercioExteriorMercanciaSAT - 1;
                                    DescEspecifica["Cve_MercanciaDescripcionEspecificaSAT"] = Cve_MercanciaDescripcionEspecificaSAT;
                                    DescEspecifica["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                                    DescEspecifica["Iniciales"] = gUsuario.Iniciales;
                                    DescEspecifica["Anexo24"] = 0;
                                    DescEspecifica["Copia"] = 0;
                                    DescEspecifica["Cancelado"] = 1;
                                    DescEspecifica["Marca"] = Funciones.sqlEscape(DescripcionEspecifica.Marca);
                                    DescEspecifica["Modelo"] = Funciones.sqlEscape(DescripcionEspecifica.Modelo);
                                    DescEspecifica["SubModelo"] = Funciones.sqlEscape(DescripcionEspecifica.SubModelo);
                                    DescEspecifica["NumeroSerie"] = Funciones.sqlEscape(DescripcionEspecifica.NumeroSerie);
                                    _BookList.Find(p => p.BookName == "MercanciaDescripcionEspecificaSAT").DataContent.Rows.Add(DescEspecifica);
                                    IdMercanciaDescripcionEspecificaSAT++;
                                }
                            }
                        }
                    }
                }

                //Agregar num de orden si es MISATIX
                if (IsMISATIX)
                {
                    if (AddendanumOrden != null && !string.IsNullOrEmpty(AddendanumOrden.numOrden))
                    {
                        DataRow numOrdenrow = _BookList.Find(p => p.BookName == "numOrden").DataContent.NewRow();

                        numOrdenrow["IdnumOrden"] = IdnumOrden;
                        numOrdenrow["Cve_numOrden"] = Cve_numOrden;
                        numOrdenrow["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                        numOrdenrow["Iniciales"] = gUsuario.Iniciales;
                        numOrdenrow["Anexo24"] = 0;
                        numOrdenrow["Copia"] = 0;
                        numOrdenrow["Cancelado"] = 1;
                        numOrdenrow["numOrden"] = AddendanumOrden.numOrden;
                        numOrdenrow["UUID"] = AddendanumOrden.UUID;

                        _BookList.Find(p => p.BookName == "numOrden").DataContent.Rows.Add(numOrdenrow);

                        IdnumOrden++;
                    }
                }

                //Agregar Vales de Despensa
                if (ValesDeDespensa != null && ValesDeDespensa.Detalles != null && ValesDeDespensa.Detalles.Count > 0)
                {
                    DataRow _ValesDeDespensaRow = _BookList.Find(p => p.BookName == "ValesDeDespensa").DataContent.NewRow();

                    _ValesDeDespensaRow["IdValesDeDespensa"] = IdValesDeDespensa;
                    _ValesDeDespensaRow["Cve_ValesDeDespensa"] = Cve_ValesDeDespensa;
                    _ValesDeDespensaRow["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                    _ValesDeDespensaRow["Iniciales"] = gUsuario.Iniciales;
                    _ValesDeDespensaRow["Anexo24"] = 0;
                    _ValesDeDespensaRow["Copia"] = 0;
                    _ValesDeDespensaRow["Cancelado"] = 1;
                    _ValesDeDespensaRow["version"] = ValesDeDespensa.version;
                    _ValesDeDespensaRow["tipoOperacion"] = ValesDeDespensa.tipoOperacion;
                    _ValesDeDespensaRow["registroPatronal"] = ValesDeDespensa.registroPatronal;
                    _ValesDeDespensaRow["numeroDeCuenta"] = ValesDeDespensa.numeroDeCuenta;
                    _ValesDeDespensaRow["total"] = ValesDeDespensa.total;
                    _ValesDeDespensaRow["UUID"] = ValesDeDespensa.UUID;

                    _BookList.Find(p => p.BookName == "ValesDeDespensa").DataContent.Rows.Add(_ValesDeDespensaRow);

                    IdValesDeDespensa++;

                    foreach (CLS_ValesDeDespensaDET_Info detalle in ValesDeDespensa.Detalles)
                    {
                        DataRow _ValesDeDespensaRowDET = _BookList.Find(p => p.BookName == "ValesDeDespensaDET").DataContent.NewRow();

                        _ValesDeDespensaRowDET["IdValesDeDespensaDET"] = IdValesDeDespensaDET;
                        _ValesDeDespensaRowDET["IdValesDeDespensa"] = IdValesDeDespensa - 1;
                        _ValesDeDespensaRowDET["Cve_ValesDeDespensaDET"] = Cve_ValesDeDespensaDET;
                        _ValesDeDespensaRowDET["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                        _ValesDeDespensaRowDET["Iniciales"] = gUsuario.Iniciales;
                        _ValesDeDespensaRowDET["iCantidad"] = 1;
                        _ValesDeDespensaRowDET["identificador"] = Funciones.sqlEscape(detalle.identificador);
                        _ValesDeDespensaRowDET["fecha"] = detalle.fecha;
                        _ValesDeDespensaRowDET["rfc"] = Funciones.sqlEscape(detalle.rfc);
                        _ValesDeDespensaRowDET["curp"] = Funciones.sqlEscape(detalle.curp);
                        _ValesDeDespensaRowDET["nombre"] = Funciones.sqlEscape(detalle.nombre);
                        _ValesDeDespensaRowDET["numSeguridadSocial"] = Funciones.sqlEscape(detalle.numSeguridadSocial);
                        _ValesDeDespensaRowDET["importe"] = detalle.importe;

                        _BookList.Find(p => p.BookName == "ValesDeDespensaDET").DataContent.Rows.Add(_ValesDeDespensaRowDET);

                        IdValesDeDespensaDET++;
                    }

                }

                if (EstadoDeCuentaCombustible != null)
                {
                    DataRow _EstadoDeCuentaCombustible = _BookList.Find(p => p.BookName == "EstadoDeCuentaCombustible").DataContent.NewRow();
                    _EstadoDeCuentaCombustible["IdEstadoDeCuentaCombustible"] = IdEstadoDeCuentaCombustible;
                    _EstadoDeCuentaCombustible["Cve_EstadoDeCuentaCombustible"] = Cve_EstadoDeCuentaCombustible;
                    _EstadoDeCuentaCombustible["Fecha_Registro"] = DateTime.Now.ToString(GlobalClass.FMT_DATE);
                    _EstadoDeCuentaCombustible["Iniciales"] = gUsuario.Iniciales;
                    _EstadoDeCuentaCombustible["Anexo24"] = 0;
                    _EstadoDeCuentaCombustible["Copia"] = 0;
                    _EstadoDeCuentaCombustible["Cancelado"] = 1;
                    _EstadoDeCuentaCombustible["TipoOperacion"] = EstadoDeCuentaCombustible.TipoOperacion;
                    _EstadoDeCuentaCombustible["NumeroDeCuenta"] = EstadoDeCuentaCombustible.NumeroDeCuenta;
                    _EstadoDeCuentaCombustible["SubTotal"] = EstadoDeCuentaCombustible.SubTotal;
                    _EstadoDeCuentaCombustible["Total"] = EstadoDeCuentaCombustible.Total;
                    _EstadoDeCuentaCombustible["UUID"] = EstadoDeCuentaCombustible.UUID;

                    _BookList.Find(p => p.BookName == "EstadoDeCuentaCombustible").DataContent.Rows.Add(_EstadoDeCuentaCombustible);
                    IdEstadoDeCuentaCombustible++;
                }

                IdMaestra++;
                IdComprobante++;
                return string.Empty;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }
        /// <summary>
        /// Inserta el registro de la bitacora general de SAT
        /// </summary>
        /// <param name="Mssg">String con el mensaje a registrar normalmente no contiene mas de 50 caracteres</param>
        public void InsertBitacoraSAT(string Mssg)
        {
            try
            {
                CLS_gMaestraSAT_DAL gMaestraSATDAL = new CLS_gMaestraSAT_DAL();
                IdBitacora = gMaestraSATDAL.GetFolio("IdBitacora", IdBitacora);

                int countdata;
                countdata = _BookList.Find(p => p.BookName == ProcessTableName).DataContent.Rows.Count;
                int FolioUbicacion;
                int IdBitFolio = gMaestraSATDAL.GetFolioOnly(ProcessTableName);

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "Bitacora").DataContent.Rows)
                {
                    FolioUbicacion = dRow["FolioUbicacion"] != DBNull.Value ? Convert.ToInt32(dRow["FolioUbicacion"].ToString()) : 0;
                    dRow["IdBitacora"] = IdBitacora + Convert.ToInt32(dRow["IdBitacora"].ToString());
                    dRow["Comments"] = (dRow["Comments"] != DBNull.Value && !string.IsNullOrEmpty(dRow["Comments"].ToString())) ? dRow["Comments"] : Mssg;

                    if (Mssg == "Información procesada")
                        dRow["FolioUbicacion"] = (IdBitFolio - countdata);
                    else
                        dRow["FolioUbicacion"] = 0;
                    if (FolioUbicacion < 0)
                        dRow["FolioUbicacion"] = (FolioUbicacion * -1);
                    countdata--;
                }

                this.BulkIns(BitacoraTableName, _BookList.Find(p => p.BookName == "Bitacora").DataContent);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Metodo principal para integrar en bulk insert
        /// </summary>
        /// <returns>string mensaje de error de obtener en el proceso, string vacio en caso contrario</returns>
        public string InsertBooksSAT()
        {
            try
            {
                CLS_gMaestraSAT_DAL gMaestraSATDAL = new CLS_gMaestraSAT_DAL();
                CLS_MAESTRA bd = new CLS_MAESTRA();
                IdMaestra = gMaestraSATDAL.GetFolio("IdMaestra", IdMaestra);
                IdComprobante = gMaestraSATDAL.GetFolio("IdComprobante", IdComprobante);
                IdDetalleComprobante = gMaestraSATDAL.GetNextId(bd.GetDetailTableName("IdComprobante"));
                IdImpuestoProducto = gMaestraSATDAL.GetFolio("IdImpuestoProducto", IdImpuestoProducto);
                IdImpuestoTras = gMaestraSATDAL.GetFolio("IdImpuestoTras", IdImpuestoTras);
                IdImpuestoRet = gMaestraSATDAL.GetFolio("IdImpuestoRet", IdImpuestoRet);
                IdPago = gMaestraSATDAL.GetFolio("IdPago", IdPago);
                IdPagoDocto = gMaestraSATDAL.GetFolio("IdPagoDocto", IdPagoDocto);
                IdPagoImpuesto = gMaestraSATDAL.GetFolio("IdPagoImpuesto", IdPagoImpuesto);
                IdPagoTras = gMaestraSATDAL.GetFolio("IdPagoTras", IdPagoTras);
                IdPagoRet = gMaestraSATDAL.GetFolio("IdPagoRet", IdPagoRet);
                IdRecibo = gMaestraSATDAL.GetFolio("IdRecibo", IdRecibo);
                IdComercioExteriorSAT = gMaestraSATDAL.GetFolio("IdComercioExteriorSAT", IdComercioExteriorSAT);
                IdComercioExteriorMercanciaSAT = gMaestraSATDAL.GetFolio("IdComercioExteriorMercanciaSAT", IdComercioExteriorMercanciaSAT);
                IdMercanciaDescripcionEspecificaSAT = gMaestraSATDAL.GetFolio("IdMercanciaDescripcionEspecificaSAT", IdMercanciaDescripcionEspecificaSAT);
                if (IsMISATIX)
                {
                    IdnumOrden = gMaestraSATDAL.GetFolio("IdnumOrden", IdnumOrden);
                }
                IdValesDeDespensa = gMaestraSATDAL.GetFolio("Idvalesdedespensa", IdValesDeDespensa);
                IdValesDeDespensaDET = IdValesDeDespensa;

                if (!IsNullEstadoDeCuentaCombustible)
                {
                    IdEstadoDeCuentaCombustible = gMaestraSATDAL.GetFolio("IdEstadoDeCuentaCombustible", IdEstadoDeCuentaCombustible);
                }

                //Asignar ids relacionados
                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "gMaestra").DataContent.Rows)
                {
                    dRow["Cve_Maestra"] = IdMaestra + Convert.ToInt32(dRow["Cve_Maestra"].ToString());
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "gComprobante").DataContent.Rows)
                {
                    dRow["IdComprobante"] = IdComprobante + Convert.ToInt32(dRow["IdComprobante"].ToString());
                    dRow["IdMaestra"] = IdMaestra + Convert.ToInt32(dRow["IdMaestra"].ToString());
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "gComprobanteDET").DataContent.Rows)
                {
                    dRow["IdComprobante"] = IdComprobante + Convert.ToInt32(dRow["IdComprobante"].ToString());
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "ImpuestoProducto").DataContent.Rows)
                {
                    dRow["IdImpuestoProducto"] = IdImpuestoProducto + Convert.ToInt32(dRow["IdImpuestoProducto"].ToString());
                    dRow["IdDetalleComprobante"] = IdDetalleComprobante + Convert.ToInt32(dRow["IdDetalleComprobante"].ToString());
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "ImpuestoTras").DataContent.Rows)
                {
                    dRow["IdImpuestoTras"] = IdImpuestoTras + Convert.ToInt32(dRow["IdImpuestoTras"].ToString());
                    dRow["IdMaestra"] = IdMaestra + Convert.ToInt32(dRow["IdMaestra"].ToString());
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "ImpuestoRet").DataContent.Rows)
                {
                    dRow["IdImpuestoRet"] = IdImpuestoRet + Convert.ToInt32(dRow["IdImpuestoRet"].ToString());
                    dRow["IdMaestra"] = IdMaestra + Convert.ToInt32(dRow["IdMaestra"].ToString());
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "Pago").DataContent.Rows)
                {
                    dRow["IdPago"] = IdPago + Convert.ToInt32(dRow["IdPago"].ToString());
                    dRow["IdMaestra"] = IdMaestra + Convert.ToInt32(dRow["IdMaestra"].ToString());
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "PagoDocto").DataContent.Rows)
                {
                    dRow["IdPagoDocto"] = IdPagoDocto + Convert.ToInt32(dRow["IdPagoDocto"].ToString());
                    dRow["IdPago"] = IdPago + Convert.ToInt32(dRow["IdPago"].ToString());
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "PagoImpuesto").DataContent.Rows)
                {
                    dRow["IdPagoImpuesto"] = IdPagoImpuesto + Convert.ToInt32(dRow["IdPagoImpuesto"].ToString());
                    dRow["IdPago"] = IdPago + Convert.ToInt32(dRow["IdPago"].ToString());
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "PagoRet").DataContent.Rows)
                {
                    dRow["IdImpuestoRet"] = IdPagoRet + Convert.ToInt32(dRow["IdImpuestoRet"].ToString());
                    dRow["IdPagoImpuesto"] = IdPagoImpuesto + Convert.ToInt32(dRow["IdPagoImpuesto"].ToString());
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "PagoTras").DataContent.Rows)
                {
                    dRow["IdImpuestoTras"] = IdPagoTras + Convert.ToInt32(dRow["IdImpuestoTras"].ToString());
                    dRow["IdPagoImpuesto"] = IdPagoImpuesto + Convert.ToInt32(dRow["IdPagoImpuesto"].ToString());
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "Recibo").DataContent.Rows)
                {
                    dRow["IdRecibo"] = IdRecibo + Convert.ToInt32(dRow["IdRecibo"].ToString());
                    dRow["IdMaestra"] = IdComprobante + Convert.ToInt32(dRow["IdMaestra"].ToString());
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "ComercioExteriorSAT").DataContent.Rows)
                {
                    dRow["IdComercioExteriorSAT"] = IdComercioExteriorSAT + Convert.ToInt32(dRow["IdComercioExteriorSAT"].ToString());
                    dRow["IdMaestra"] = IdMaestra + Convert.ToInt32(dRow["IdMaestra"].ToString());
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "ComercioExteriorMercanciaSAT").DataContent.Rows)
                {
                    dRow["IdComercioExteriorMercanciaSAT"] = IdComercioExteriorMercanciaSAT + Convert.ToInt32(dRow["IdComercioExteriorMercanciaSAT"].ToString());
                    dRow["IdComercioExteriorSAT"] = IdComercioExteriorSAT + Convert.ToInt32(dRow["IdComercioExteriorSAT"].ToString());
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "MercanciaDescripcionEspecificaSAT").DataContent.Rows)
                {
                    dRow["IdMercanciaDescripcionEspecificaSAT"] = IdMercanciaDescripcionEspecificaSAT + Convert.ToInt32(dRow["IdMercanciaDescripcionEspecificaSAT"].ToString());
                    dRow["IdComercioExteriorMercanciaSAT"] = IdComercioExteriorMercanciaSAT + Convert.ToInt32(dRow["IdComercioExteriorMercanciaSAT"].ToString());
                }

                //Asignar ids relacionados a num de orden
                if (IsMISATIX)
                {
                    foreach (DataRow dRow in _BookList.Find(p => p.BookName == "numOrden").DataContent.Rows)
                    {
                        dRow["IdnumOrden"] = IdnumOrden + (dRow["IdnumOrden"] != DBNull.Value ? Convert.ToInt32(dRow["IdnumOrden"].ToString()) : 0);
                    }
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "ValesDeDespensa").DataContent.Rows)
                {
                    dRow["IdValesDeDespensa"] = IdValesDeDespensa + Convert.ToInt32(dRow["IdValesDeDespensa"].ToString());
                }

                foreach (DataRow dRow in _BookList.Find(p => p.BookName == "ValesDeDespensaDET").DataContent.Rows)
                {
                    dRow["IdValesDeDespensaDET"] = IdValesDeDespensaDET + Convert.ToInt32(dRow["IdValesDeDespensaDET"].ToString());
                }

                //Asignar ids relacionados a EstadoDeCuentaCombustible

                mGeneralConfig = mGeneralConfig_BAL.GetGeneralConfigInfo();

                if (mGeneralConfig.EstadoDeCuentaCombustible && !IsNullEstadoDeCuentaCombustible)
                {
                    foreach (DataRow dRow in _BookList.Find(p => p.BookName == "EstadoDeCuentaCombustible").DataContent.Rows)
                    {
                        dRow["IdEstadoDeCuentaCombustible"] = IdEstadoDeCuentaCombustible + Convert.ToInt32(dRow["IdEstadoDeCuentaCombustible"].ToString());
                    }
                }

                //Grabar datos via bulkinsert
                this.BulkIns(MaestraTableName, _BookList.Find(p => p.BookName == "gMaestra").DataContent);
                this.BulkIns(ComprobanteTableName, _BookList.Find(p => p.BookName == "gComprobante").DataContent);
                this.BulkIns(ComprobanteDETTableName, _BookList.Find(p => p.BookName == "gComprobanteDET").DataContent);
                this.BulkIns(ImpuestoProductoTableName, _BookList.Find(p => p.BookName == "ImpuestoProducto").DataContent);
                this.BulkIns(ImpuestoTrasTableName, _BookList.Find(p => p.BookName == "ImpuestoTras").DataContent);
                this.BulkIns(ImpuestoRetTableName, _BookList.Find(p => p.BookName == "ImpuestoRet").DataContent);
                this.BulkIns(PagoTableName, _BookList.Find(p => p.BookName == "Pago").DataContent);
                this.BulkIns(PagoDoctoTableName, _BookList.Find(p => p.BookName == "PagoDocto").DataContent);
                this.BulkIns(PagoImpuestoTableName, _BookList.Find(p => p.BookName == "PagoImpuesto").DataContent);
                this.BulkIns(PagoTrasTableName, _BookList.Find(p => p.BookName == "PagoTras").DataContent);
                this.BulkIns(PagoRetTableName, _BookList.Find(p => p.BookName == "PagoRet").DataContent);
                this.BulkIns(ReciboTableName, _BookList.Find(p => p.BookName == "Recibo").DataContent);
                this.BulkIns(ComercioExteriorSATTableName, _BookList.Find(p => p.BookName == "ComercioExteriorSAT").DataContent);
                this.BulkIns(ComercioExteriorMercanciaSATTableName, _BookList.Find(p => p.BookName == "ComercioExteriorMercanciaSAT").DataContent);
                this.BulkIns(MercanciaDescripcionEspecificaSATTableName, _BookList.Find(p => p.BookName == "MercanciaDescripcionEspecificaSAT").DataContent);

                //Numero de orden si es MISATIX
                if (IsMISATIX)
                {
                    this.BulkIns(numOrdenTableName, _BookList.Find(p => p.BookName == "numOrden").DataContent);
                }

                //Vales de Despensa si es que tiene
                this.BulkIns(ValesDeDespensaTableName, _BookList.Find(p => p.BookName == "ValesDeDespensa").DataContent);
                this.BulkIns(ValesDeDespensaTableNameDET, _BookList.Find(p => p.BookName == "ValesDeDespensaDET").DataContent);

                if (mGeneralConfig.EstadoDeCuentaCombustible && !IsNullEstadoDeCuentaCombustible)
                {
                    this.BulkIns(EstadoDeCuentaCombustibleTableName, _BookList.Find(p => p.BookName == "EstadoDeCuentaCombustible").DataContent);
                }
                return String.Empty;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }

        }
        /// <summary>
        /// Hace un bulkinsert en la base de datos
        /// </summary>
        /// <param name="tableName">Nombre de la Tabla en la base de datos donde se quiere insertar</param>
        /// <param name="dt">Datatable con los registros a ser insertados</param>
        public void BulkIns(string tableName, DataTable dt)
        {
            using (SqlBulkCopy writer = new SqlBulkCopy(CONFIG.CONN_STRING_BOOK))
            {
                writer.DestinationTableName = tableName;
                writer.BatchSize = dt.Rows.Count;
                writer.BulkCopyTimeout = 9999;
                writer.WriteToServer(dt);
                writer.Close();
            }
        }

        /// <summary>
        /// Establece el estado de comprobante CFDI a Validado o No, asi como el comentario del estatus
        /// </summary>
        /// <param name="SessionId">Codigo de la sesion actual de los borrados</param>
        /// <param name="UUIDs">Codigo de UUIDs separados por ','</param>
        /// <param name="Status">True | False de acuerdo a si debe ser Validado | No</param>
        /// <param name="Mssg">Mensaje a ser puesto en el campo de estatus</param>
        /// <returns>True | False de acuerdo si se pudo actualizar o no</returns>
        public bool SetCFDIStatusByUUIDs(int SessionId, string UUIDs, bool Status, string Mssg)
        {
            try
            {
                if (String.IsNullOrEmpty(UUIDs))
                {
                    return true;
                }

                string InString = String.Format(@"SELECT * FROM dbo.FN_GetStringAsTable( '{0}' )", EscapeSql(UUIDs));

                if (String.IsNullOrEmpty(Mssg))
                {
                    Mssg = "No Detallado.";
                }
                else
                {
                    Mssg = Funciones.StringLimit("Comentario de cancelación : " + Mssg, 100, "...");
                }

                string sqlstring = string.Empty;
                sqlstring += string.Format(GlobalClass.CFSQL_SET_DATEFORMAT, GlobalClass.DBZeroDate);
                sqlstring += string.Format(GlobalClass.CFSQL_SET_DATEFIRST, GlobalClass.DBZeroDate);
                sqlstring += string.Format(@"
                                        UPDATE {1} SET [Status] = '{4}', Cancelado = '{5}'
                                        WHERE SesionId = '{2}' AND UUID IN ( {3} )
                                        "
                                          , GlobalClass.DBZeroDate
                                          , CFDITableName
                                          , SessionId
                                          , InString
                                          , EscapeSql(Mssg)
                                          , Status ? 1 : 0);

                sqlstring += string.Format(GlobalClass.CFSQL_SET_DATEFORMAT, GlobalClass.DBZeroDate);
                sqlstring += string.Format(GlobalClass.CFSQL_SET_DATEFIRST, GlobalClass.DBZeroDate);

                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(sqlstring, CONFIG.CONN_STRING_BOOK));
            }
            catch (Exception ex)
            {
                Console.WriteLine(String.Format("SATProcess_BLL(SetCFDIStatusByUUIDs) : ({0})", ex.Message));
                return false;
            }
        }

        /// <summary>
        /// Obtiene la tabla SATProcessCFDI acorde a los parametros proporcionados
        /// </summary>
        /// <param name="SessionId">Numero de la sesion actual</param>
        /// <param name="CFDIType">0 Enviados | 1 Recibidos</param>
        /// <param name="Top">Numero de registros a tomar como maximo</param>
        /// <returns></returns>
        public DataTable GetDownloadedCFDIs(int SessionId, int CFDIType, int Top)
        {
            try
            {
                string sqlstr = String.Format(@"SELECT TOP {3} UUID, UUID FROM {0} Cfdi 
                                                WHERE Cfdi.SesionId = '{1}' AND Cfdi.CFDIType = '{2}' 
                                                AND ( ISNULL( FechaEmisionSAT, '{{' + CONVERT(VARCHAR(15),CAST('1-2-1492' AS DATETIME),6) + '}}' ) != '{{' + CONVERT(VARCHAR(15),CAST('1-2-1492' AS DATETIME),6) + '}}' AND ISNULL( FechaTimbradoSAT, '{{' + CONVERT(VARCHAR(15),CAST('1-2-1492' AS DATETIME),6) + '}}' ) != '{{' + CONVERT(VARCHAR(15),CAST('1-2-1492' AS DATETIME),6) + '}}' )"
                                              , CFDITableName, SessionId, CFDIType, Top);

                return SqlHelper.ExecuteDatatable(sqlstr, CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception)
            {
                return null;
            }
        }
        /// <summary>
        /// Obtiene la tabla SATProcessCFD por el UUID proporcionado
        /// </summary>
        /// <param name="SessionId">Número de la sesión actual</param>
        /// <param name="CFDIType">0  Enviados | 1  Recibidos</param>
        /// <param name="UUID">UUID de</param>
        /// <returns></returns>
        public DataTable GetDownloadedCFDIsByUUID(int SessionId, int CFDIType, string UUID)
        {
            try
            {
                string sqlstr = String.Format(@"SELECT UUID, UUID FROM {0} Cfdi 
                                                WHERE Cfdi.SesionId = '{1}' AND Cfdi.CFDIType = '{2}' 
                                                AND ( ISNULL( FechaEmisionSAT, '{{' + CONVERT(VARCHAR(15),CAST('1-2-1492' AS DATETIME),6) + '}}' ) != '{{' + CONVERT(VARCHAR(15),CAST('1-2-1492' AS DATETIME),6) + '}}' AND ISNULL( FechaTimbradoSAT, '{{' + CONVERT(VARCHAR(15),CAST('1-2-1492' AS DATETIME),6) + '}}' ) != '{{' + CONVERT(VARCHAR(15),CAST('1-2-1492' AS DATETIME),6) + '}}' )
                                                AND ( Cfdi.UUID IN ( SELECT * FROM dbo.FN_GetStringAsTable( '{3}' ) ) ) "
                , CFDITableName, SessionId, CFDIType, EscapeSql(UUID));
                return SqlHelper.ExecuteDatatable(sqlstr, CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("SATProcess_BLL(GetDownloadedCFDIsByUUID) : ({0})", ex.Message));
            }
        }
        /// <summary>
        /// Obtiene los cfdis insertados de acuerdo a los rangos de fecha proporcionados
        /// </summary>
        /// <param name="fhaini">Fecha donde inicia el rango</param>
        /// <param name="fhafin">Fecha donde termina el </param>
        /// <param name="IsReceived">Si es recibida o expedida</param>
        /// <returns></returns>
        public DataTable GetCFDIsInserted(DateTime fhaini, DateTime fhafin, bool IsReceived)
        {
            try
            {
                CLS_MAESTRA maestraDAL = new CLS_MAESTRA();
                string tablename = maestraDAL.GetHeaderTableName("IdMaestra");
                string sqlstr = String.Format(@"
                                              SELECT * FROM {0} WHERE 
                                                (CONVERT(datetime, fecha, 6) >= '{{ {1}, 6 }}' AND
                                                  CONVERT(datetime, fecha, 6) <= '{{ {2}, 6 }}') AND
                                                    ISNULL(UUIDMngr2,'') <> '' AND EmisorRFCReceptorRFC = '{3}' "
                                              , tablename
                                              , fhaini.ToString(GlobalClass.FMT_DATE)
                                              , fhafin.ToString(GlobalClass.FMT_DATE)
                                              , IsReceived ? GlobalClass.LNZ_CUENTA_SAT : GlobalClass.LNZ_UUID_SAT);
                return SqlHelper.ExecuteDatatable(sqlstr, CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("SATProcess_BLL(GetDownloadedCFDIsByUUID) : ({0})", ex.Message));
            }
        }
        /// <summary>
        /// Determina si un UUID específico ya existe en gMaestra
        /// </summary>
        /// <param name="UUID"></param>
        /// <returns>true | false</returns>
        public bool ExistgMaestra(string UUID)
        {
            try
            {
                string sqlstr = String.Format(@"SELECT UUID, IdMaestra FROM gMaestra WHERE UUID = '{0}' ", EscapeSql(UUID));

                DataTable dt = SqlHelper.ExecuteDatatable(sqlstr, CONFIG.CONN_STRING_BOOK);

                if (dt == null)
                {
                    throw new Exception(@"No se puede realizar la operación.");
                }

                return dt.Rows.Count > 0;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("SATProcess_BLL(ExistgMaestra) : ({0})", ex.Message));
            }
        }
        /// <summary>
        /// Obtiene el Id de maetra en base de datos de acuerdo al UUID proporcionado
        /// </summary>
        /// <param name="UUID"></param>
        /// <returns></returns>
        public int GetIdMaestra(string UUID)
        {
            try
            {
                string sqlstr = String.Format(@"SELECT UUID, IdMaestra FROM gMaestra WHERE UUID = '{0}' ", EscapeSql(UUID));

                DataTable dtMaestra = SqlHelper.ExecuteDatatable(sqlstr, CONFIG.CONN_STRING_BOOK);

                if (dtMaestra == null)
                {
                    return 0;
                }
                else if (dtMaestra.Rows.Count == 0)
                {
                    return 0;
                }
                else if (dtMaestra.Rows[0]["IdMaestra"] == DBNull.Value)
                {
                    return 0;
                }
                return Convert.ToInt32(dtMaestra.Rows[0]["IdMaestra"].ToString());
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("SATProcess_BLL(GetIdMaestra) : ({0})", ex.Message));
            }
        }
        /// <summary>
        /// Verifica si la tabla gMaestra tiene XML
        /// </summary>
        /// <param name="UUID"></param>
        /// <returns>true | false</returns>
        public static bool ExistXMLgMaestraSAT(string UUID)
        {
            try
            {
                string sqlstr = String.Format(@"SELECT IdMaestra, XML FROM gMaestra WHERE UUID = '{0}' ", EscapeSql(UUID));
                DataTable dt = SqlHelper.ExecuteDatatable(sqlstr, CONFIG.CONN_STRING_BOOK);

                if (dt == null)
                {
                    return false;
                }
                else if (dt.Rows.Count == 0)
                {
                    return false;
                }
                else if (dt.Rows[0]["XML"] == DBNull.Value)
                {
                    return false;
                }
                else if (String.IsNullOrEmpty(dt.Rows[0]["XML"].ToString()))
                {
                    return false;
                }

                return true;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("SATProcess_BLL(ExistXMLgMaestraSAT) : ({0})", ex.Message));
            }
        }

        /// <summary>
        /// Establece el estado de comprobante CFDI a cancelado y validado, asi como el comentario del estatus
        /// </summary>
        /// <param name="UUIDs">Lista con el UUID y la fecha de cancelación de cada comprobante</param>
        /// <param name="Mssg">Mensaje a ser puesto en el campo Status</param>
        /// <returns>True | False de acuerdo si se pudo actualizar o no</returns>
        public static bool SetStatusByUUIDs(List<string[]> UUIDs, string Mssg)
        {
            try
            {
                if (UUIDs.Count == 0)
                {
                    return true;
                }

                string SQLString = String.Empty;

                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFORMAT, GlobalClass.DBZeroDate);
                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFIRST, GlobalClass.DBZeroDate);
                string fechaCancelacion, newline;
                foreach (string[] item in UUIDs)
                {
                    if (!String.IsNullOrEmpty(item[1].ToString().Trim()))
                    {
                        /***
                        * Formateamos la fecha de cancelación, 
                        * ya que normalmente viene en la forma 2020-05-13T04:26:28.2559689-06:00,
                        * guardamos solo la fecha de cancelación en el estado 
                        * Cancelada y Validada.
                        */
                        fechaCancelacion = String.Format(", Fecha_Cancelacion = '{0}'",
                                                                    Convert.ToDateTime(item[1].ToString().Trim()).ToString(GlobalClass.FMT_DATE));
                    }
                    else
                    {
                        fechaCancelacion = String.Empty;
                    }
                    newline = @" UPDATE gMaestra SET Fecha_Confirmacion = ( '{1}' ), kValidarCFDI = 0, [Status] = '{2}', 
                                 Cancelado = 1, Valido = 1 {3} WHERE UUID = '{0}' AND ISNULL(Cancelado,0) = 0 ";

                    SQLString += String.Format(newline,
                                              EscapeSql(item[0]),
                                              DateTime.Now.ToString(GlobalClass.FMT_DATE),
                                              EscapeSql(Mssg),
                                              fechaCancelacion);
                }

                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFORMAT, GlobalClass.DBZeroDate);
                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFIRST, GlobalClass.DBZeroDate);

                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(SQLString, CONFIG.CONN_STRING_BOOK, 900));
            }
            catch (Exception ex)
            {
                Console.WriteLine(String.Format("SATProcess_BLL(SetStatusByUUIDs) : ({0})", ex.Message));
                return false;
            }
        }
        /// <summary>
        /// Establece el estado de los comprobantes CFDI a cancelados y validados
        /// </summary>
        /// <param name="dt">Tabla con las columnas UUID y FechaCancelacion</param>
        /// <returns>True | False de acuerdo si se pudo actualizar o no</returns>
        public static bool SetStatusByUUID(DataTable dt)
        {
            try
            {
                if (dt.Rows.Count == 0)
                {
                    return true;
                }

                string SQLString = String.Empty;

                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFORMAT, GlobalClass.DBZeroDate);
                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFIRST, GlobalClass.DBZeroDate);
                foreach (DataRow dr in dt.Rows)
                {
                    SQLString += String.Format(@" UPDATE {0} SET 
                                                            Fecha_Confirmacion = '{3}', 
                                                            Fecha_Cancelacion = '{2}',
                                                            kValidarCFDI = 0, [Status] = 'Proceso Terminado', Cancelado = 1, Valido = 1
                                                            WHERE 
                                                            UUID = '{1}'",
                                              GlobalClass.LNZ_BookName,
                                              EscapeSql(dr["UUID"].ToString()),
                                              Convert.ToDateTime(dr["FechaCancelacion"]).ToString(GlobalClass.FMT_DATE),
                                              DateTime.Now.ToString(GlobalClass.FMT_DATE));
                }

                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFORMAT, GlobalClass.DBZeroDate);
                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFIRST, GlobalClass.DBZeroDate);

                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(SQLString, CONFIG.CONN_STRING_BOOK));
            }
            catch (Exception ex)
            {
                Console.WriteLine(String.Format("SATProcess_BLL(SetStatusByUUIDs) : ({0})", ex.Message));
                return false;
            }
        }
        /// <summary>
        /// Limita la longitud de una cadena al tamaño indicado
        /// </summary>
        /// <param name="s">Cadena a limitar</param>
        /// <param name="size">Tamaño máximo</param>
        /// <returns>Cadena limitada</returns>
        private static string StringLimit(string s, int size)
        {
            return Funciones.StringLimit(s, size, String.Empty);
        }

        /// <summary>
        /// Duplica las comillas simples de un valor que se agrega a una sentencia SQL
        /// </summary>
        /// <param name="value">Valor a escapar</param>
        /// <returns>Valor con las comillas simples duplicadas</returns>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Inserta la tabla SATProcessCFD
        /// </summary>
        /// <param name="dt"></param>
        public static void InsertCFDI(DataTable dt)
        {
            using (SqlBulkCopy writer = new SqlBulkCopy(CONFIG.CONN_STRING_BOOK))
            {
                try
                {
                    writer.DestinationTableName = "SATProcessCFDI";
                    writer.WriteToServer(dt);
                    writer.Close();
                }
                catch (Exception)
                {
                    return;
                }
            }
        }
        /// <summary>
        /// Inserta la tabla SATProcessCANC
        /// </summary>
        /// <param name="dt"></param>
        public static void InsertCANC(DataTable dt)
        {
            using (SqlBulkCopy writer = new SqlBulkCopy(CONFIG.CONN_STRING_BOOK))
            {
                try
                {
                    writer.DestinationTableName = "SATProcessCANC";
                    writer.WriteToServer(dt);
                    writer.Close();
                }
                catch (SqlException)
                {
                    return;
                }
            }
        }

        /// <summary>
        /// Inserta un proceso en la tabla de procesos y obtiene su Id
        /// </summary>
        /// <param name="SATProcess">Proceso a insertar</param>
        /// <returns>Id del proceso insertado, 0 en caso de error</returns>
        public static int InsertProcess(CLS_SATProcess_Info SATProcess)
        {
            int LastId;
            try
            {
                System.Reflection.PropertyInfo[] _props = GetProperties(SATProcess);

                if (_props == null)
                {
                    return 0;
                }

                string fieldstr = String.Empty;
                string valuesstr = String.Empty;

                foreach (PropertyInfo prop in _props)
                {
                    if (prop.Name == "Id") // Builtin Prop
                        continue;

                    fieldstr += String.Format(@"{0},", prop.Name);
                    if (prop.PropertyType == typeof(DateTime))
                    {
                        valuesstr += String.Format(@"'{0}',", ((DateTime)prop.GetValue(SATProcess)).ToString(GlobalClass.FMT_DATE));
                    }
                    if (prop.PropertyType == typeof(string))
                    {
                        valuesstr += String.Format(@"'{0}',", EscapeSql((string)prop.GetValue(SATProcess)));
                    }
                    if (prop.PropertyType == typeof(Boolean))
                    {
                        valuesstr += String.Format(@"{0},", (prop.GetValue(SATProcess).ToString().ToUpper() == true.ToString().ToUpper()) ? 1 : 0);
                    }
                    if (prop.PropertyType == typeof(int))
                    {
                        valuesstr += String.Format(@"{0},", prop.GetValue(SATProcess));
                    }

                }

                fieldstr = fieldstr.Substring(0, fieldstr.Length - 1);
                valuesstr = valuesstr.Substring(0, valuesstr.Length - 1);

                LastId = Convert.ToInt32(SqlHelper.ExecuteDatatable(String.Format(@"INSERT INTO {0} ( {1} ) VALUES ( {2} ); ", ProcessTableName, fieldstr, valuesstr) + String.Format(@"SELECT CAST(SCOPE_IDENTITY() AS INT);", ProcessTableName, fieldstr, valuesstr), CONFIG.CONN_STRING_BOOK).Rows[0][0].ToString());
            }
            catch
            {
                LastId = 0;
            }
            return LastId;
        }
        /// <summary>
        /// Insert a table in Sql Server
        /// </summary>
        /// <param name="dt">Datatable to insert</param>
        /// <param name="DestinationTable">"Table Name in Server</param>
        /// <param name="connection">Connection to the server</param>
        /// <returns></returns>
        public static string InsertTable(DataTable dt, string DestinationTable, ref SqlConnection connection)
        {
            if (dt == null)
                return String.Empty;

            if (string.IsNullOrEmpty(DestinationTable))
                return String.Empty;

            using (SqlBulkCopy writer = new SqlBulkCopy(connection))
            {
                try
                {
                    writer.DestinationTableName = DestinationTable;
                    writer.WriteToServer(dt);
                    writer.Close();
                }
                catch (Exception ex)
                {
                    return ex.Message;
                }
            }
            return String.Empty;
        }
        /// <summary>
        /// Escribe el nombre del Explorador a usar en la tabla procesos.
        /// </summary>
        /// <param name="ProccesId">Id del proceso en donde escribirá el nombre del explorador</param>
        /// <param name="cookie">Nombre del explorador</param>
        /// <returns>Cadena con el valor escrito, vacía en caso de no poderse realizar la escritura.</returns>
        public static string SetCookieToProcces(int ProccesId, string cookie)
        {
            try
            {
                DataTable dtProcces = SqlHelper.ExecuteDatatable(
                                  GlobalClass.CFSQL_SET_DATEFORMAT
                                + GlobalClass.CFSQL_SET_DATEFIRST
                                + String.Format(@"UPDATE {0} SET {1} = '{2}' WHERE Id = '{3}'",
                                ProcessTableName,
                                "Cookie",
                                EscapeSql(cookie),
                                ProccesId)
                                + String.Format(@"SELECT {1} FROM {0} WHERE Id = '{2}' ", ProcessTableName, "Cookie", ProccesId)
                                + GlobalClass.CFSQL_RESET_DATEFORMAT
                                + GlobalClass.CFSQL_RESET_DATEFIRST, CONFIG.CONN_STRING_BOOK);

                if (dtProcces != null)
                {
                    if (dtProcces.Rows.Count > 0)
                    {
                        return dtProcces.Rows[0][CLS_SATProcess_Info.FieldNames.Cookie] == DBNull.Value ? String.Empty : dtProcces.Rows[0][CLS_SATProcess_Info.FieldNames.Cookie].ToString();
                    }
                    else
                    {
                        return String.Empty;
                    }
                }

                return String.Empty;
            }
            catch (Exception ex)
            {
                Console.WriteLine(String.Format("StoredProcedureAccess(SetCookiesToProcces) : ({0})", ex.Message));
                return String.Empty;
            }
        }
        /// <summary>
        /// Establece el estado de FinSearch a True, determinando que ya se terminó la búsqueda de todos los CFDI((s)
        /// </summary>
        /// <param name="ProccesId"></param>
        /// <param name="comments"></param>
        /// <returns>True | False</returns>
        public static bool SetFinishSearchToProcces(int ProccesId, string comments)
        {
            try
            {

                return Convert.ToBoolean(SqlHelper.ExecuteScalar(
                                GlobalClass.CFSQL_SET_DATEFORMAT
                              + GlobalClass.CFSQL_SET_DATEFIRST
                              + String.Format(@"UPDATE {0} SET ImportFinished = 1, Comments = '{2}' WHERE Id = '{3}'", ProcessTableName, "Status", EscapeSql(Funciones.StringLimit(comments, 100, "...")), ProccesId)
                              + String.Format(@"SELECT ImportFinished FROM {0} WHERE Id = '{2}'", ProcessTableName, "Status", ProccesId)
                              + GlobalClass.CFSQL_RESET_DATEFORMAT
                              + GlobalClass.CFSQL_RESET_DATEFIRST
                              , CONFIG.CONN_STRING_BOOK));

            }
            catch (Exception ex)
            {
                Console.WriteLine(String.Format("StoredProcedureAccess(SetFinishSearchToProcces) : ({0})", ex.Message));
                return false;
            }
        }
        /// <summary>
        ///  Establece el tiempo en el cual finaliza el Proceso
        /// </summary>
        /// <param name="ProccesId"></param>
        /// <param name="EndTime"></param>
        /// <returns>True | False</returns>
        public static bool SetEndTimeToProcces(int ProccesId, DateTime EndTime)
        {
            try
            {

                return Convert.ToBoolean(SqlHelper.ExecuteScalar(
                                  GlobalClass.CFSQL_SET_DATEFORMAT
                                + GlobalClass.CFSQL_SET_DATEFIRST
                                + String.Format(@"UPDATE {0} SET EndOn = '{2}' WHERE Id = '{3}'", ProcessTableName, "Status", EndTime.ToString(GlobalClass.FMT_DATE), ProccesId)
                                // Eliminación de Registros Duplicados en SATProcessCFDI
                                + String.Format(@"
                                                SELECT UUID
                                                    INTO #UUIDToBeDeleted 
                                                    FROM {2} B
                                                    GROUP BY UUID HAVING COUNT(*) > 1

                                                DELETE {2} FROM {2} 
                                                    INNER JOIN #UUIDToBeDeleted T 
                                                    ON T.UUID = {2}.UUID 
                                                    WHERE {2}.FechaTimbradoSAT != '{3}' AND {2}.SesionId = {1}

                                                DROP TABLE #UUIDToBeDeleted
                                                "
                                                , ProcessTableName
                                                , ProccesId
                                                , CFDITableName
                                                , GlobalClass.DBZeroDate
                                )
                                + String.Format(@"SELECT COUNT(1) FROM {0} WHERE Id = '{2}' AND EndOn IS NOT NULL", ProcessTableName, "Status", ProccesId)
                                + GlobalClass.CFSQL_RESET_DATEFORMAT
                                + GlobalClass.CFSQL_RESET_DATEFIRST
                                , CONFIG.CONN_STRING_BOOK));
            }
            catch (Exception ex)
            {
                Console.WriteLine(String.Format("StoredProcedureAccess(SetFinishSearchToProcces) : ({0})", ex.Message));
                return false;
            }
        }
        /// <summary>
        /// establece el mensaje en el comento del proceso
        /// </summary>
        /// <param name="ProccesId">Id del proceso</param>
        /// <param name="Mssg">mensaje</param>
        /// <returns></returns>
        public static bool AddMssgToProcess(int ProccesId, string Mssg)
        {
            try
            {
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(
                            GlobalClass.CFSQL_SET_DATEFORMAT
                          + GlobalClass.CFSQL_SET_DATEFIRST
                          + String.Format(@"UPDATE {0} SET Comments = '{2}' WHERE Id = '{3}'", ProcessTableName, "Status", EscapeSql(Funciones.StringLimit(Mssg, 400, "...")), ProccesId)
                          + String.Format(@"SELECT COUNT(1) FROM {0} WHERE Id = '{2}'", ProcessTableName, "Status", ProccesId)
                          + GlobalClass.CFSQL_RESET_DATEFORMAT
                          + GlobalClass.CFSQL_RESET_DATEFIRST
                          , CONFIG.CONN_STRING_BOOK));
            }
            catch (Exception ex)
            {
                Console.WriteLine(String.Format("StoredProcedureAccess(AddMssgToProcess) : ({0})", ex.Message));
                return false;
            }
        }
        /// <summary>
        /// Verifica si la operación está o no lista para obtener los resultados.
        /// </summary>
        /// <param name="ProccesId"></param>
        /// <returns>True | False</returns>
        public static bool CanLaunchResult(int ProccesId)
        {
            try
            {
                return ((int)(SqlHelper.ExecuteScalar(String.Format(@"SELECT COUNT(1) AS Status FROM {0} WHERE Id = '{1}' AND ImportFinished = 1 AND OK = 0", ProcessTableName, ProccesId), CONFIG.CONN_STRING_BOOK)) > 0 ? 1 : 0) == 1;
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// Verifica si la extracción de CFDI(s) está finalizada
        /// </summary>
        /// <param name="ProccesId"></param>
        /// <returns>Falso | Verdadero</returns>
        public static bool IsDownloadFinished(int ProccesId)
        {
            try
            {
                return ((int)(SqlHelper.ExecuteScalar(String.Format(@"SELECT COUNT(1) AS Status FROM {0} WHERE Id = '{1}' AND DownloadFinished = 1", ProcessTableName, ProccesId), CONFIG.CONN_STRING_BOOK)) > 0 ? 1 : 0) == 1;
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// Determina si la operación de inserción en el bloque final está finalizada.
        /// </summary>
        /// <param name="ProccesId"></param>
        /// <returns>Falso | Verdadero</returns>
        public static bool IsImportFinished(int ProccesId)
        {
            try
            {
                return ((int)(SqlHelper.ExecuteScalar(String.Format(@"SELECT COUNT(1) AS Status FROM {0} WHERE Id = '{1}' AND ImportFinished = 1", ProcessTableName, ProccesId), CONFIG.CONN_STRING_BOOK)) > 0 ? 1 : 0) == 1;
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// Determina si el proceso de recepción finalizó.
        /// </summary>
        /// <param name="ProccesId"></param>
        /// <returns>Falso | Verdadero</returns>
        public static bool IsImportReceivedFinished(int ProccesId)
        {
            try
            {
                return ((int)(SqlHelper.ExecuteScalar(String.Format(@"SELECT COUNT(1) AS Status FROM {0} WHERE Id = '{1}' AND ImportFinished2 = 1", ProcessTableName, ProccesId), CONFIG.CONN_STRING_BOOK)) > 0 ? 1 : 0) == 1;
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// Obtiene los comentarios de un proceso dado
        /// </summary>
        /// <param name="ProcessId">El Id de proceso a extraer sus comentarios</param>
        /// <returns>String: El comentario del proceso</returns>
        public static string GetCommentsProcess(int ProcessId)
        {
            string r = String.Empty;

            try
            {
                DataTable dt = SqlHelper.ExecuteDatatable(String.Format(@"SELECT Id, Comments FROM {0} WHERE Id = '{1}'", ProcessTableName, ProcessId), CONFIG.CONN_STRING_BOOK);

                if (dt != null)
                {
                    if (dt.Rows.Count > 0)
                    {
                        r = dt.Rows[0]["Comments"] != DBNull.Value ? dt.Rows[0]["Comments"].ToString() : String.Empty;
                    }
                }

                return r;
            }
            catch (Exception)
            {
                return String.Empty;
            }
        }
        /// <summary>
        /// Verifica el estatus de los resultados insertados
        /// </summary>
        /// <param name="ProccesId"></param>
        /// <returns></returns>
        public static DataTable GetFinishStatus(int ProccesId)
        {
            try
            {
                return SqlHelper.ExecuteDatatable(String.Format(@"SELECT Id, ImportFinished, ImportFinished2 FROM {0} WHERE Id = '{1}' ", ProcessTableName, ProccesId), CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception)
            {
                return null;
            }
        }
        /// <summary>
        /// Establece el estado de los comprobantes cancelados de la sesion
        /// </summary>
        /// <param name="SessionId">Codigo de la sesion actual de los borrados</param>
        /// <param name="UUID">UUID a actualizar; vacio para todos los de la sesion</param>
        /// <param name="Status">Estatus a establecer</param>
        /// <returns>True | False de acuerdo si se pudo actualizar o no</returns>
        public static bool SetCFDIStatus(int SessionId, string UUID, string Status)
        {
            try
            {
                string uuidListString = string.Empty;

                if (!String.IsNullOrEmpty(UUID))
                {
                    uuidListString = String.Format(@" AND ( (UUID = '{0}') ) ", EscapeSql(UUID));
                }

                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(
                                                      GlobalClass.CFSQL_SET_DATEFORMAT
                                                    + GlobalClass.CFSQL_SET_DATEFIRST
                                                    + String.Format(@"UPDATE {0} SET [Status] = '{2}' WHERE SesionId = '{3}' {4}", CANCTableName, "Status", EscapeSql(Status), SessionId, uuidListString)
                            , CONFIG.CONN_STRING_BOOK));
            }
            catch (Exception ex)
            {
                Console.WriteLine(String.Format("SATProcess_BLL(SetCFDIStatus) : ({0})", ex.Message));
                return false;
            }
        }

        private static System.Reflection.PropertyInfo[] GetProperties(CLS_SATProcess_Info SATProcess)
        {
            try
            {
                Type _type = SATProcess.GetType();
                return _type.GetProperties();
            }
            catch
            {
                return null;
            }
        }
        /// <summary>
        /// Marca como canceladas en gMaestra los comprobantes de la lista proporcionada.
        /// </summary>
        /// <param name="SesionId">Id de la sesion actual</param>
        /// <param name="UUIDs">Lista con el UUID y la fecha de cancelación de cada comprobante</param>
        /// <param name="TipoFecha">Tipo de fecha con la que se realizó la búsqueda</param>
        public void UpdatagMaestraCancelado(int SesionId, List<string[]> UUIDs, string TipoFecha = "Fecha de Facturación")
        {
            try
            {
                if (UUIDs == null || UUIDs.Count < 1)
                    return;

                string campo;
                if (TipoFecha.Equals("Fecha de Facturación"))
                    campo = "Fecha";
                else
                    campo = "FechaTimbrado";

                string SQLString = String.Empty;
                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFORMAT, GlobalClass.DBZeroDate);
                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFIRST, GlobalClass.DBZeroDate);

                string fechaCancelacion, newline;

                foreach (string[] item in UUIDs)
                {
                    if (!String.IsNullOrEmpty(item[1]))
                    {
                        /*** Formateamos la fecha de cancelación, 
                        * ya que normalmente viene en la forma 2020-05-13T04:26:28.2559689-06:00, guardamos 
                        * solo la fecha de cancelación en el estado Cancelada y Validada.
                        */
                        fechaCancelacion = String.Format(", Fecha_Cancelacion = '{0}'",
                                                                    Convert.ToDateTime(item[1].ToString().Trim()).ToString(GlobalClass.FMT_DATE));
                    }
                    else
                    {
                        fechaCancelacion = String.Empty;
                    }

                    newline = @" UPDATE {0} SET Fecha_Confirmacion = ( '{4}' ), kValidarCFDI = 0, [Status] = 'CANCELADA EN {1}: {4}', 
                                 Cancelado = 1, Valido = 1 {6} WHERE UUID = '{5}' ";

                    SQLString += String.Format(newline,
                                               "gMaestra",
                                               campo,
                                               SesionId,
                                               GlobalClass.DBZeroDate,
                                               DateTime.Now.ToString(GlobalClass.FMT_DATE),
                                               EscapeSql(item[0]),
                                               fechaCancelacion);
                }
                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFORMAT, GlobalClass.DBZeroDate);
                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFIRST, GlobalClass.DBZeroDate);
                SqlHelper.ExecuteNonQuery(SQLString, this.ConnectionString);
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// Updates the import status and sets error message
        /// </summary>
        /// <param name="EstatusImportacion">Import status value; the caller passes the current process Id (SesionId), which selects the row</param>
        /// <param name="T">Invoice or Received</param>
        /// <param name="ErrorMessage">Custom Error message</param>
        public void UpdateImportSATProcess(int EstatusImportacion, int T, string ErrorMessage)
        {
            try
            {
                int status = EstatusImportacion;
                string CampoEstatus = (T == 0) ? "ImportFinished" : "ImportFinished2";
                string CampoRetry = (T == 0) ? "RetryImport" : "RetryImportReceived";
                string SQLString = string.Empty;

                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFORMAT, GlobalClass.DBZeroDate);
                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFIRST, GlobalClass.DBZeroDate);

                if (string.IsNullOrEmpty(ErrorMessage))
                {
                    SQLString += String.Format(@" UPDATE {0} SET Status = {1}, {2} = {3}, {4} = 0, Comments = Comments + ' Importación realizada. ' WHERE Id = '{5}' ", ProcessTableName, EstatusImportacion, CampoEstatus, status, CampoRetry, EstatusImportacion);
                }
                else
                {
                    SQLString += String.Format(@" BEGIN TRY ");
                    SQLString += String.Format(@" BEGIN TRANSACTION ");
                    SQLString += String.Format(@" UPDATE {0} SET Status = {1} WHERE Id = '{2}' ", ProcessTableName, status, EstatusImportacion);
                    SQLString += String.Format(@" COMMIT TRANSACTION ");
                    SQLString += String.Format(@" END TRY ");
                    SQLString += String.Format(@" BEGIN CATCH ");
                    SQLString += String.Format(@" IF @@TRANCOUNT > 0 ROLLBACK TRANSACTION; ");
                    SQLString += String.Format(@" UPDATE {0} SET Status = {1}, {2} = {3}, {4} = {4} + 1, Comments = Comments + ' Reintentando importación. ' + '. Se actualizaron los datos de la sesión.' WHERE Id = '{5}' ", ProcessTableName, EstatusImportacion, CampoEstatus, status, CampoRetry, EstatusImportacion);
                    SQLString += String.Format(@" END CATCH ");
                }
                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFORMAT, GlobalClass.DBZeroDate);
                SQLString += String.Format(GlobalClass.CFSQL_SET_DATEFIRST, GlobalClass.DBZeroDate);

                SqlHelper.ExecuteNonQuery(SQLString, this.ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("No se pudo actualizar el estatus de la sesion actual. Error :({0})", ex.Message));
            }
        }
        /// <summary>
        /// Establece el estado de importación del proceso.
        /// </summary>
        /// <param name="CFDIType">0 Emitidos (ImportFinished), otro Recibidos (ImportFinished2)</param>
        /// <param name="ProcessId">Id del proceso a actualizar</param>
        /// <param name="estatus">True | False</param>
        public static void SetStatusImport(int CFDIType, int ProcessId, bool estatus)
        {
            try
            {
                SqlHelper.ExecuteScalar(
                    GlobalClass.CFSQL_SET_DATEFORMAT
                  + GlobalClass.CFSQL_SET_DATEFIRST
                  + String.Format(@"UPDATE {0} SET {1} = {2} ", ProcessTableName, (CFDIType == 0) ? "ImportFinished" : "ImportFinished2", estatus ? 1 : 0)
                  + String.Format(@"WHERE Id = '{0}'", ProcessId)
                  + GlobalClass.CFSQL_RESET_DATEFORMAT
                  + GlobalClass.CFSQL_RESET_DATEFIRST, CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception ex)
            {
                Console.WriteLine(String.Format("StoredProcedureAccess(SetStatusImport) : ({0})", ex.Message));
            }
        }
        /// <summary>
        /// Extrae los datos de la tabla gMaestra de acuerdo a año mes
        /// </summary>
        /// <param name="anio">Año a extraer</param>
        /// <param name="mes">Mes a Extraer</param>
        /// <returns>DataTable conteniodo los valores extraidos de esa consulta</returns>
        public DataTable getDataXML(int anio, int mes)
        {
            string sqlstr = string.Empty;

            sqlstr += String.Format(GlobalClass.CFSQL_SET_DATEFORMAT, GlobalClass.DBZeroDate);
            sqlstr += String.Format(GlobalClass.CFSQL_SET_DATEFIRST, GlobalClass.DBZeroDate);

            sqlstr += String.Format(@"SELECT LibroOrig, IdMaestra, UUID, [Status], ISNULL(XML,'') AS XML FROM gMaestra ");
            if (mes == 0)
                sqlstr += String.Format(@"WHERE YEAR(Fecha) = '{0}' ", anio);
            else
                sqlstr += String.Format(@"WHERE YEAR(Fecha) = '{0}' AND MONTH(Fecha) = '{1}' ", anio, mes);

            sqlstr += String.Format(GlobalClass.CFSQL_SET_DATEFORMAT, GlobalClass.DBZeroDate);
            sqlstr += String.Format(GlobalClass.CFSQL_SET_DATEFIRST, GlobalClass.DBZeroDate);


            return SqlHelper.ExecuteDatatable(sqlstr, CONFIG.CONN_STRING_BOOK);
        }
        /// <summary>
        /// Carga los resultados de la Sesion Activa
        /// </summary>
        /// <param name="SesionId">Sesion ID que se obtendrá, normalmente retornada por una búsqueda en SAT</param>
        /// <returns></returns>
        public DataTable CargarStatusProcesos(int SesionId)
        {
            try
            {
                return SqlHelper.ExecuteDatatable(String.Format(@"SELECT * FROM {0} WHERE Id = '{1}' ", ProcessTableName, SesionId), ConnectionString);
            }
            catch (Exception)
            {
                return new DataTable();
            }
        }
        #endregion

        /// <summary>
        /// Libro con los registros que se insertaran en la base de datos
        /// </summary>
        public struct SATBooks
        {
            /// <summary>
            /// Nombre del libro
            /// </summary>
            public string BookName;
            /// <summary>
            /// Registros del libro
            /// </summary>
            public DataTable DataContent;
            public int GenericNumDoc;
            public int CurrentNumDoc;
            public int NextNumDoc;
        }
    }
}
