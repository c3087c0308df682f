using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    /// <summary>
    /// Entidad HistorialVerificacionArticulo69
    /// </summary>
    public class CLS_HistorialVerificacionArticulo69Info
    {
        /// <summary>
        /// Propiedad para obtener y asignar el Id de historial de verificación
        /// </summary>
        public int Id { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar la fecha de pre-verificación
        /// </summary>
        public DateTime FechaVerificacion { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar el total de sociedades en las listas actualizadas del SAT
        /// </summary>
        public int TotalVericacion { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar la cantidad de nombres (razones sociales) encontrados
        /// en las listas actualizadas del SAT a pre-verificar.
        /// </summary>
        public int CantidadEncontrados { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar la cantidad de proveedores con nombres encontrados.
        /// </summary>
        public int CantidadRFCProveedores { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar la cantidad de comprobantes recibidos por nombres encontrados.
        /// </summary>
        public int TotalComprobantesProveedores { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar el monto total de los comprobantes recibidos por nombres encontrados.
        /// </summary>
        public double MontoTotalProveedores { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar la cantidad de clientes con nombres encontrados.
        /// </summary>
        public int CantidadRFCClientes { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar la cantidad de comprobantes emitidos por nombres encontrados.
        /// </summary>
        public int TotalComprobantesClientes { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar el monto total de los comprobantes emitidos por nombres encontrados.
        /// </summary>
        public double MontoTotalClientes { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar la cantidad de comprobantes.
        /// </summary>
        public int TotalComprobantes { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar el monto total de los comprobantes.
        /// </summary>
        public double MontoTotalFacturas { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar el artículo a auditar.
        /// </summary>
        public string Articulo { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar el mensaje de respuesta a la pre-verificación del listado negro.
        /// </summary>
        public string Message { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar la acción tomada.
        /// </summary>
        public string Accion { get; set; }

        public class FielNames
        {
            public const string Id = "NUM_DOC";
            public const string FechaVerificacion = "FechaVerificacion";
            public const string TotalVericacion = "TotalVericacion";
            public const string CantidadEncontrados = "CantidadEncontrados";
            public const string CantidadRFCProveedores = "CantidadRFCProveedores";
            public const string TotalComprobantesProveedores = "TotalComprobantesProveedores";
            public const string MontoTotalProveedores = "MontoTotalProveedores";
            public const string CantidadRFCClientes = "CantidadRFCClientes";
            public const string TotalComprobantesClientes = "TotalComprobantesClientes";
            public const string MontoTotalClientes = "MontoTotalClientes";
            public const string TotalComprobantes = "TotalComprobantes";
            public const string MontoTotalFacturas = "MontoTotalFacturas";
            public const string Articulo = "Articulo";
            public const string Message = "Message";
            public const string Accion = "Accion";
        }
    }
}
