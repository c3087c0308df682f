using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Impuesto (traslado o retención) de un concepto.
    /// </summary>
    public class CLS_ImpuestoProducto_Info
    {
        #region Propiedades
        public int Id { get; set; }
        public int IdDetalle { get; set; }
        public string Tipo { get; set; }
        public decimal Base { get; set; }
        public string Impuesto { get; set; }
        public string TipoFactor { get; set; }
        public decimal TasaOCuota { get; set; }
        public decimal Importe { get; set; }
        #endregion
    }
}
