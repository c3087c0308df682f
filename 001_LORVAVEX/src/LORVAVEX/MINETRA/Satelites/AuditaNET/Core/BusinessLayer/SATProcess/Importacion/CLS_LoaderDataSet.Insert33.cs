/*
 * Turns one parsed CFDI comprobante into new rows of the shared in-memory dataSet. It writes a
 * master row in SAT_Maestra, comprobante-level taxes in Traslado and Retencion, and one Conceptos
 * row per concept. Each concept's taxes go to 201_ImpuestosConceptos, tied to it by a GUID string
 * in Relacion; related-CFDI rows and implocal local-tax rows are written too. Most row IDs are the
 * target table's current row count plus one, so they stay unique and line up with 1-based row
 * positions only while rows are appended in order. ImportComprobante runs the steps in a fixed
 * sequence and records how far it got, so a failure can be undone with RemoveRelatedRows.
 */
using System;
using System.Data;
using System.Data.SqlTypes;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using CFDlibSerializer.Entities;
using DevExpress.Utils;
using DevExpress.XtraEditors;
using LORVAVEX.PROCNASA;
using System.Xml.Serialization;
using CFDLib;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Adds one SAT_Maestra row from the comprobante and returns its new ID, which is also
        /// written to IdDocto. Header text such as version, type and date comes from the first row
        /// of DatosXML's Comprobante table, not from the typed object. IdImportacion is used as a
        /// 1-based position into SAT_Importaciones: for example, 3 reads row index 2 for Importe.
        /// Several tax-total and path columns are left as DBNull. Any failure is rethrown as a new
        /// Exception that carries only the original message.
        /// </summary>
        private int InsertComprobante33(CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante, DataSet DatosXML, int IdImportacion)
        {
            try
            {
                //Aqui agregaran a la tabla de Maestras y obtengo el ID de la misma para insertarselo en las tablas hijas
                int _IdMaestra = 0;

                _IdMaestra = dataSet.Tables["SAT_Maestra"].Rows.Count + 1;

                DataRow _Row = dataSet.Tables["SAT_Maestra"].NewRow();

                _Row["ID"] = _IdMaestra;
                _Row["Autorizado"] = DBNull.Value;
                _Row["IdDocto"] = _IdMaestra;
                _Row["FechaCreacion"] = DateTime.Now;
                _Row["FechaAutorizado"] = DBNull.Value;
                _Row["Login"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                _Row["RutaXML"] = DBNull.Value;
                _Row["RutaPDF"] = DBNull.Value;
                _Row["Exportado"] = 0;
                _Row["LOCKED"] = 0;
                _Row["IdSistOrigen"] = 1;
                _Row["CondicionesDePago"] = Comprobante.CondicionesDePago;
                _Row["Descuento"] = Comprobante.Descuento;
                _Row["Estatus"] = DBNull.Value;
                _Row["MetodoPago32"] = DBNull.Value;
                _Row["MonedaP"] = DBNull.Value;
                _Row["TextoAuxiliar"] = DBNull.Value;
                _Row["TerminoFacturas"] = DBNull.Value;
                _Row["CuentaPago"] = DBNull.Value;
                _Row["FechaPago"] = DBNull.Value;
                _Row["Nombre"] = Comprobante.Emisor.Nombre;
                _Row["RFC"] = Comprobante.Emisor.Rfc;
                _Row["FormaDePago"] = Comprobante.FormaPago;
                _Row["NoCertificado"] = Comprobante.NoCertificado;
                _Row["TotalTrasladosISR"] = DBNull.Value;
                _Row["TotalTrasladosIVA"] = DBNull.Value;
                _Row["TotalRetencionesIEPS"] = DBNull.Value;
                _Row["TotalRetencionesIVA"] = DBNull.Value;
                _Row["TotalRetencionesISR"] = DBNull.Value;
                _Row["TotalOtrosImpuestos"] = DBNull.Value;
                _Row["TotalImpuestosTrasladadosLocales"] = DBNull.Value;
                _Row["ReceptorNombre"] = Comprobante.Receptor.Nombre;
                _Row["ReceptorRFC"] = Comprobante.Receptor.Rfc;
                _Row["Serie"] = Comprobante.Serie;
                _Row["Folio"] = Comprobante.Folio;
                _Row["Confirmacion"] = Comprobante.Confirmacion;
                _Row["TipoRelacion"] = Comprobante.CfdiRelacionados.TipoRelacion;

                // Only the first related UUID is kept on the master row; the full list is written
                // later by InsertCfdiRelacionados. Both the list null check and the count check
                // are needed before ElementAt(0), because ElementAt throws on an empty sequence.
                if (Comprobante.CfdiRelacionados.CfdiRelacionado != null)
                    if(Comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
                        _Row["IdUUIDRelacion"] = Comprobante.CfdiRelacionados.CfdiRelacionado.ElementAt(0).UUID;

                _Row["ReceptorResidenciaFiscal"] = Comprobante.Receptor.ResidenciaFiscal;
                _Row["ReceptorNumRegIdTrib"] = Comprobante.Receptor.NumRegIdTrib;
                _Row["ReceptorUsoCFDI"] = Comprobante.Receptor.UsoCFDI;
                _Row["Version"] = DatosXML.Tables["Comprobante"].Rows[0]["version"].ToString();
                _Row["TipoComprobante"] = DatosXML.Tables["Comprobante"].Rows[0]["tipoDeComprobante"].ToString();
                _Row["Fecha"] = DatosXML.Tables["Comprobante"].Rows[0]["fecha"].ToString();
                _Row["RutaOrigen"] = DatosXML.Tables["Comprobante"].Rows[0]["RutaOrigen"].ToString();
                _Row["IdRow"] = IdImportacion;
                _Row["Importe"] = Convert.ToDouble(dataSet.Tables["SAT_Importaciones"].Rows[IdImportacion - 1]["Importe"].ToString());

                _Row["SubTotal"] = Comprobante.SubTotal;
                _Row["Total"] = Comprobante.Total;

                _Row["RutaXML"] = DBNull.Value;
                _Row["TasaIEPS"] = DBNull.Value;
                _Row["IVA"] = DBNull.Value;
                _Row["IEPS"] = DBNull.Value;
                _Row["ISR"] = DBNull.Value;
                _Row["TotalConIEPS"] = DBNull.Value;
                _Row["Desglose"] = DBNull.Value;
                _Row.Table.Rows.Add(_Row);

                return _IdMaestra;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Writes one Conceptos row per concept, each tagged with a fresh GUID in Relacion. The
        /// same GUID is passed to InsertConceptTaxRows, so every tax row of that concept can be
        /// matched back to its concept row. Only the first traslado and the first retención are
        /// copied into the concept row's own tax columns; the full lists go to
        /// 201_ImpuestosConceptos.
        /// </summary>
        private void ImportComplements(CFDlibSerializer.Entities.Cfd33.Comprobante MyCfdv22, int _IdMaestra)
        {
            try
            {
                DataRow _Row;

                CFDlibSerializer.Entities.Cfd33.ComprobanteConceptoImpuestosTraslado _ImpuestosTraslado;
                CFDlibSerializer.Entities.Cfd33.ComprobanteConceptoImpuestosRetencion _ImpuestosRetenciones;

                double _TrasladoIVA;
                double _RetencionIVA;

                foreach (var Concepto in MyCfdv22.Conceptos)
                {
                    // The GUID is generated per concept, so two concepts with identical data still
                    // get distinct Relacion values.
                    Guid MiGuid = Guid.NewGuid();

                    _Row = dataSet.Tables["Conceptos"].NewRow();

                    _Row["ANTICIPO"] = DBNull.Value;
                    _Row["IdMaestra"] = _IdMaestra;
                    _Row["Autorizado"] = DateTime.Now;
                    _Row["CuentaPago"] = DBNull.Value;
                    _Row["FechaPago"] = DBNull.Value;
                    _Row["Login"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                    _Row["Exportado"] = 1;

                    // This overwrites the IdMaestra set a few lines above. The value is read from
                    // the IdMaestra column of the SAT_Maestra row at position _IdMaestra - 1, so
                    // _IdMaestra is treated as a 1-based row position and that column must hold an
                    // integer.
                    _Row["IdMaestra"] = Convert.ToInt32(dataSet.Tables["SAT_Maestra"].Rows[_IdMaestra - 1]["IdMaestra"]);
                    _Row["Descripcion"] = Concepto.Descripcion;
                    _Row["noIdentificacion"] = Concepto.NoIdentificacion;
                    _Row["Unidad"] = Concepto.Unidad;
                    _Row["ProdServ"] = DBNull.Value;
                    _Row["ClaveProdServ"] = Concepto.ClaveProdServ;
                    _Row["ClaveUnidad"] = Concepto.ClaveUnidad;
                    _Row["Relacion"] = MiGuid.ToString();

                    // Each part of the chain is checked before ElementAt(0), because concepts may
                    // have no Impuestos node, no Traslados list, or an empty one.
                    if (Concepto.Impuestos != null && Concepto.Impuestos.Traslados != null && Concepto.Impuestos.Traslados.Count > 0)
                    {
                        _ImpuestosTraslado = Concepto.Impuestos.Traslados.ElementAt(0);

                        _Row["Traslado"] = _ImpuestosTraslado.Impuesto;
                        _Row["TipoFactorP"] = _ImpuestosTraslado.TipoFactor;
                        _Row["BaseP"] = _ImpuestosTraslado.Base;
                        _Row["TasaP"] = _ImpuestosTraslado.TasaOCuota;
                        _Row["ImporteP"] = _ImpuestosTraslado.Importe;
                    }

                    if (Concepto.Impuestos != null && Concepto.Impuestos.Retenciones != null && Concepto.Impuestos.Retenciones.Count > 0)
                    {
                        _ImpuestosRetenciones = Concepto.Impuestos.Retenciones.ElementAt(0);

                        _Row["Retencion"] = _ImpuestosRetenciones.Impuesto;
                        _Row["TipoFactorR"] = _ImpuestosRetenciones.TipoFactor;
                        _Row["BaseR"] = _ImpuestosRetenciones.Base;
                        _Row["TasaR"] = _ImpuestosRetenciones.TasaOCuota;
                        _Row["ImporteR"] = _ImpuestosRetenciones.Importe;
                    }

                    _Row["Cantidad"] = Concepto.Cantidad;
                    _Row["Total"] = Concepto.Importe;
                    _Row["ValorUnitario"] = Concepto.ValorUnitario;
                    _Row["Descuento"] = Concepto.Descuento;

                    // Sums the Importe of every traslado whose Impuesto code is "002". For
                    // example, amounts 16.00 and 4.50 both coded "002" give 20.50, while other
                    // codes are ignored.
                    _TrasladoIVA = 0;

                    if (Concepto.Impuestos != null && Concepto.Impuestos.Traslados != null)
                    foreach (CFDlibSerializer.Entities.Cfd33.ComprobanteConceptoImpuestosTraslado itrc in Concepto.Impuestos.Traslados)
                    {
                        if (itrc.Impuesto == "002")
                        {
                            _TrasladoIVA = _TrasladoIVA + Convert.ToDouble(itrc.Importe);
                        }
                    }
                    // A sum of exactly zero is stored as DBNull. A concept with no matching taxes
                    // and one whose matching amounts total zero therefore look the same in the
                    // table.
                    if (_TrasladoIVA == 0)
                    {
                        _Row["TOTALTRASLADOSIVA"] = DBNull.Value;
                    }
                    else
                    {
                        _Row["TOTALTRASLADOSIVA"] = _TrasladoIVA;
                    }
                    // The retención total follows the same rule as the traslado total: sum the
                    // "002" amounts, then store DBNull when the sum is zero.
                    _RetencionIVA = 0;

                    if (Concepto.Impuestos != null && Concepto.Impuestos.Retenciones != null)
                    foreach (CFDlibSerializer.Entities.Cfd33.ComprobanteConceptoImpuestosRetencion itt in Concepto.Impuestos.Retenciones)
                    {
                        if (itt.Impuesto == "002")
                        {
                            _RetencionIVA = _RetencionIVA + Convert.ToDouble(itt.Importe);
                        }
                    }
                    if (_RetencionIVA == 0)
                    {
                        _Row["TOTALRETENCIONESIVA"] = DBNull.Value;
                    }
                    else
                    {
                        _Row["TOTALRETENCIONESIVA"] = _RetencionIVA;
                    }

                    _Row["REQUIS"] = DBNull.Value;

                    // The concept row is added before its tax rows, so the Relacion value already
                    // exists in Conceptos when the rows that point to it are written.
                    _Row.Table.Rows.Add(_Row);

                    // InsertConceptTaxRows dereferences Nodo.Impuestos directly, so this null
                    // check is what keeps concepts without taxes from failing there.
                    if (Concepto.Impuestos != null)
                    {
                        InsertConceptTaxRows(Concepto, MiGuid.ToString());
                    }

                }
            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
        }

        /// <summary>
        /// Writes the comprobante-level traslados and then the retenciones, both under _IdConcepto.
        /// It does nothing when the comprobante has no Impuestos node, and it rewraps errors with a
        /// Spanish prefix.
        /// </summary>
        private void InsertConceptRows(CFDlibSerializer.Entities.Cfd33.Comprobante MyCfdv22, int _IdConcepto)
        {
            try
            {
                if (MyCfdv22.Impuestos != null)
                {
                    InsertComprobanteTrasladoRows(MyCfdv22, _IdConcepto);
                    InsertComprobanteRetencionRows(MyCfdv22, _IdConcepto);
                }
            }

            catch (Exception Ex)
            {
                throw new Exception($"Error al generar Impuestos, {Ex.Message}");
            }

        }

        /// <summary>
        /// Appends one Traslado row per comprobante-level traslado. ID and IdRow are both the
        /// table's row count plus one, recomputed inside the loop, so three traslados added to an
        /// empty table get IDs 1, 2 and 3. MyCfdv22.Impuestos.Traslados must be non-null, or the
        /// foreach throws.
        /// </summary>
        private void InsertComprobanteTrasladoRows(CFDlibSerializer.Entities.Cfd33.Comprobante MyCfdv22, int _IdConcepto)
        {
            try
            {
                DataRow _Row;

                foreach (CFDlibSerializer.Entities.Cfd33.ComprobanteImpuestosTraslado traslado in MyCfdv22.Impuestos.Traslados)
                {
                    int _IdTraslado = dataSet.Tables["Traslado"].Rows.Count;

                    _Row = dataSet.Tables["Traslado"].NewRow();

                    _Row["ID"] = _IdTraslado + 1;
                    _Row["IdMaestra"] = DBNull.Value;
                    _Row["IdRow"] = _IdTraslado + 1;
                    _Row["Autorizado"] = DateTime.Now;
                    _Row["CuentaPago"] = DBNull.Value;
                    _Row["FechaPago"] = DBNull.Value;
                    _Row["Login"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                    _Row["RutaXML"] = DBNull.Value;
                    _Row["LOCKED"] = 0;
                    _Row["IdSistOrigen"] = 0;
                    _Row["Exportado"] = 1;
                    _Row["Impuesto"] = traslado.Impuesto;
                    _Row["TipoFactorP"] = traslado.TipoFactor;
                    // This overwrites the DBNull written to IdMaestra above, so the final link is
                    // the caller's ID.
                    _Row["IdMaestra"] = _IdConcepto;
                    _Row["TasaP"] = traslado.TasaOCuota;
                    _Row["ImporteP"] = traslado.Importe;
                    _Row["idTrasladosPP"] = DBNull.Value;
                    _Row.Table.Rows.Add(_Row);
                }

            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }

        }

        /// <summary>
        /// Mirrors InsertComprobanteTrasladoRows for retenciones, writing into the Retencion table.
        /// Only Impuesto and ImporteP are taken from each entry; no factor, base or rate columns
        /// are set.
        /// </summary>
        private void InsertComprobanteRetencionRows(CFDlibSerializer.Entities.Cfd33.Comprobante MyCfdv22, int _IdConcepto)
        {
            try
            {
                DataRow _Row;

                foreach (CFDlibSerializer.Entities.Cfd33.ComprobanteImpuestosRetencion retenciones in MyCfdv22.Impuestos.Retenciones)
                {
                    int _IdRetencion = dataSet.Tables["Retencion"].Rows.Count;

                    _Row = dataSet.Tables["Retencion"].NewRow();

                    _Row["ID"] = _IdRetencion + 1;
                    _Row["IdMaestra"] = DBNull.Value;
                    _Row["IdRow"] = _IdRetencion + 1;
                    _Row["Autorizado"] = DateTime.Now;
                    _Row["CuentaPago"] = DBNull.Value;
                    _Row["FechaPago"] = DBNull.Value;
                    _Row["Login"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                    _Row["RutaXML"] = DBNull.Value;
                    _Row["LOCKED"] = 0;
                    _Row["IdSistOrigen"] = 0;
                    _Row["Exportado"] = 1;
                    _Row["Impuesto"] = retenciones.Impuesto;
                    _Row["IdMaestra"] = _IdConcepto;
                    _Row["ImporteP"] = retenciones.Importe;
                    _Row.Table.Rows.Add(_Row);
                }

            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }

        }

        /// <summary>
        /// Scans the comprobante's complement elements for implocal:ImpuestosLocales and turns
        /// every implocal:TrasladosLocales entry into a Traslado row linked to IdMaestra. Matching
        /// uses the element's qualified name, so the prefix must be exactly "implocal". The rate is
        /// always written as 0.
        /// </summary>
        public void LoadTrasladosLocales33(CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante, int IdMaestra)
        {
            DataRow _Row;
            CLS_ImpuestosTrasladosInfo _TrasladosInfo;

            try
            {
                foreach (XmlElement Any in Comprobante.Complemento.Any)
                {
                    if (Any.Name == "implocal:ImpuestosLocales" && Any.GetElementsByTagName("implocal:TrasladosLocales").Count > 0)
                    {
                        // Every TrasladosLocales element is processed, unlike the retenciones
                        // loader, which reads only the first one.
                        for (int i = 0; i < Any.GetElementsByTagName("implocal:TrasladosLocales").Count; i++)
                        {
                            // The element's outer XML is read as a stand-alone fragment into a new
                            // DataSet, and the rows of the first inferred table are used. The
                            // attributes therefore appear as columns such as ImpLocTrasladado and
                            // Importe.
                            XmlTextReader TrasladoLocal =
                                new XmlTextReader(Any.GetElementsByTagName("implocal:TrasladosLocales").Item(i).OuterXml,
                                XmlNodeType.Element, null);

                            DataSet Datos = new DataSet();
                            Datos.ReadXml(TrasladoLocal);

                            foreach (DataRow DatosTrasladosLocales in Datos.Tables[0].Rows)
                            {
                                int _IdTraslado = dataSet.Tables["Traslado"].Rows.Count;

                                _Row = dataSet.Tables["Traslado"].NewRow();

                                _TrasladosInfo = new CLS_ImpuestosTrasladosInfo();

                                string NombreImpuesto;
                                NombreImpuesto = DatosTrasladosLocales["ImpLocTrasladado"].ToString().ToUpper();

                                // The name is upper-cased before comparing, so "ish" also matches.
                                // "RIECSME" is stored under the same "ISH" label; any other name
                                // is stored upper-cased as given.
                                if (NombreImpuesto == "ISH")
                                {
                                    _TrasladosInfo.impuesto = "ISH";
                                    // Convert.ToSingle keeps the amount in single precision, so
                                    // amounts with many significant digits can be rounded before
                                    // they reach ImporteP.
                                    _TrasladosInfo.importe = Convert.ToSingle(DatosTrasladosLocales["Importe"]);
                                    _TrasladosInfo.tasa = 0;
                                }
                                else if (NombreImpuesto == "RIECSME")
                                {
                                    _TrasladosInfo.impuesto = "ISH";
                                    _TrasladosInfo.importe = Convert.ToSingle(DatosTrasladosLocales["Importe"]);
                                    _TrasladosInfo.tasa = 0;
                                }
                                else
                                {
                                    _TrasladosInfo.impuesto = DatosTrasladosLocales["ImpLocTrasladado"].ToString().ToUpper();
                                    _TrasladosInfo.importe = Convert.ToSingle(DatosTrasladosLocales["Importe"]);
                                    _TrasladosInfo.tasa = 0;
                                }

                                _Row["ID"] = _IdTraslado + 1;
                                _Row["IdMaestra"] = DBNull.Value;
                                _Row["IdRow"] = _IdTraslado + 1;
                                _Row["Autorizado"] = DateTime.Now;
                                _Row["CuentaPago"] = DBNull.Value;
                                _Row["FechaPago"] = DBNull.Value;
                                _Row["Login"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                                _Row["RutaXML"] = DBNull.Value;
                                _Row["LOCKED"] = 0;
                                _Row["IdSistOrigen"] = 0;
                                _Row["Exportado"] = 1;
                                _Row["Impuesto"] = _TrasladosInfo.impuesto;
                                _Row["TipoFactorP"] = _TrasladosInfo.tipoFactor;
                                _Row["IdMaestra"] = IdMaestra;
                                _Row["TasaP"] = _TrasladosInfo.tasa;
                                _Row["ImporteP"] = _TrasladosInfo.importe;
                                _Row["idTrasladosPP"] = DBNull.Value;
                                _Row.Table.Rows.Add(_Row);
                            }
                        }
                    }
                }
            }
            catch (Exception Ex)
            {
                // Unlike the other methods here, this message embeds Ex.ToString(), so the inner
                // exception type and stack text are kept in the message.
                throw new Exception(string.Format("Obtener Traslado Locales: {0}", Ex));
            }
        }

        /// <summary>
        /// Same flow as LoadTrasladosLocales33, but for implocal:RetencionesLocales into the
        /// Retencion table. Only the first RetencionesLocales element of each ImpuestosLocales node
        /// is read, through Item(0).
        /// </summary>
        public void LoadRetencionesLocales33(CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante, int IdMaestra)
        {
            DataRow _Row;
            CLS_ImpuestosRetencionesInfo _RetencionesInfo;

            try
            {
                foreach (XmlElement Any in Comprobante.Complemento.Any)
                {
                    if (Any.Name == "implocal:ImpuestosLocales" && Any.GetElementsByTagName("implocal:RetencionesLocales").Count > 0)
                    {
                        XmlTextReader RetencionLocal =
                            new XmlTextReader(Any.GetElementsByTagName("implocal:RetencionesLocales").Item(0).OuterXml,
                            XmlNodeType.Element, null);

                        DataSet Datos = new DataSet();
                        Datos.ReadXml(RetencionLocal);
                        DataTable dt = Datos.Tables[0];

                        // One info object is reused for every row. This works because both
                        // impuesto and importe are reassigned on each pass.
                        _RetencionesInfo = new CLS_ImpuestosRetencionesInfo();

                        foreach (DataRow DatosRetencionLocal in dt.Rows)
                        {
                            int _IdRetencion = dataSet.Tables["Retencion"].Rows.Count;

                            _Row = dataSet.Tables["Retencion"].NewRow();

                            string NombreImpuestoRetencion = DatosRetencionLocal["ImpLocRetenido"].ToString();
                            
                            // This comparison is case-sensitive, but the else branch upper-cases
                            // the name. So "ish" still ends up stored as "ISH", the same result as
                            // the first branch.
                            if (NombreImpuestoRetencion == "ISH")
                            {
                                _RetencionesInfo.impuesto = "ISH";
                                _RetencionesInfo.importe = Convert.ToSingle(DatosRetencionLocal["Importe"]);
                            }
                            else
                            {
                                _RetencionesInfo.impuesto = DatosRetencionLocal["ImpLocRetenido"].ToString().ToUpper();
                                _RetencionesInfo.importe = Convert.ToSingle(DatosRetencionLocal["Importe"]);
                            }

                            _Row["ID"] = _IdRetencion + 1;
                            _Row["IdMaestra"] = DBNull.Value;
                            _Row["IdRow"] = _IdRetencion + 1;
                            _Row["Autorizado"] = DateTime.Now;
                            _Row["CuentaPago"] = DBNull.Value;
                            _Row["FechaPago"] = DBNull.Value;
                            _Row["Login"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                            _Row["RutaXML"] = DBNull.Value;
                            _Row["LOCKED"] = 0;
                            _Row["IdSistOrigen"] = 0;
                            _Row["Exportado"] = 1;
                            _Row["Impuesto"] = _RetencionesInfo.impuesto;
                            _Row["IdMaestra"] = IdMaestra;
                            _Row["ImporteP"] = _RetencionesInfo.importe;

                            _Row.Table.Rows.Add(_Row);
                        }
                    }
                }
            }
            catch (Exception Ex)
            {
                throw new Exception(string.Format("Obtener Retenciones Locales: {0}", Ex));
            }
        }

        /// <summary>
        /// Appends one 201_ImpuestosConceptos row per concept traslado, then one per retención.
        /// Tipo tells the two kinds apart, and Relacion carries the concept's GUID. The caller must
        /// pass a concept whose Impuestos is non-null.
        /// </summary>
        private void InsertConceptTaxRows(CFDlibSerializer.Entities.Cfd33.ComprobanteConcepto Nodo, string _Uuid)
        {
            try
            {
                DataRow _Row1;

                if (Nodo.Impuestos.Traslados != null && Nodo.Impuestos.Traslados.Count > 0)
                {
                    foreach (CFDlibSerializer.Entities.Cfd33.ComprobanteConceptoImpuestosTraslado Translado in Nodo.Impuestos.Traslados)
                    {
                        // The ID is recomputed from the row count on each pass. Traslados and
                        // retenciones share one numbering sequence, so two traslados and one
                        // retención get IDs n+1, n+2 and n+3.
                        int _IdTrasIEPS = dataSet.Tables["201_ImpuestosConceptos"].Rows.Count;

                        _Row1 = dataSet.Tables["201_ImpuestosConceptos"].NewRow();

                        _Row1["ID"] = _IdTrasIEPS + 1;
                        _Row1["IdMaestra"] = DBNull.Value;
                        _Row1["IdRow"] = _IdTrasIEPS + 1;
                        _Row1["Autorizado"] = DateTime.Now;
                        _Row1["CuentaPago"] = DBNull.Value;
                        _Row1["FechaPago"] = DBNull.Value;
                        _Row1["Login"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                        _Row1["RutaXML"] = DBNull.Value;
                        _Row1["LOCKED"] = 0;
                        _Row1["IdSistOrigen"] = 0;
                        _Row1["Exportado"] = 1;

                        _Row1["Anticipo"] = 0;
                        _Row1["Tipo"] = "TRASLADO";
                        _Row1["Impuesto"] = Translado.Impuesto;
                        _Row1["TipoFactorP"] = Translado.TipoFactor;
                        _Row1["BaseP"] = Translado.Base;
                        _Row1["TasaP"] = Translado.TasaOCuota;
                        _Row1["ImporteP"] = Translado.Importe;
                        _Row1["Relacion"] = _Uuid;

                        _Row1.Table.Rows.Add(_Row1);
                    }
                }

                if (Nodo.Impuestos.Retenciones != null && Nodo.Impuestos.Retenciones.Count > 0)
                {
                    foreach (CFDlibSerializer.Entities.Cfd33.ComprobanteConceptoImpuestosRetencion Retencion in Nodo.Impuestos.Retenciones)
                    {
                        int _IdRetIEPS = dataSet.Tables["201_ImpuestosConceptos"].Rows.Count;

                        _Row1 = dataSet.Tables["201_ImpuestosConceptos"].NewRow();

                        _Row1["ID"] = _IdRetIEPS + 1;
                        _Row1["IdMaestra"] = DBNull.Value;
                        _Row1["IdRow"] = _IdRetIEPS + 1;
                        _Row1["Autorizado"] = DateTime.Now;
                        _Row1["CuentaPago"] = DBNull.Value;
                        _Row1["FechaPago"] = DBNull.Value;
                        _Row1["Login"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                        _Row1["RutaXML"] = DBNull.Value;
                        _Row1["LOCKED"] = 0;
                        _Row1["IdSistOrigen"] = 0;
                        _Row1["Exportado"] = 1;

                        _Row1["Anticipo"] = 0;
                        _Row1["Tipo"] = "RETENCION";
                        _Row1["Impuesto"] = Retencion.Impuesto;
                        _Row1["TipoFactorP"] = Retencion.TipoFactor;
                        _Row1["BaseP"] = Retencion.Base;
                        _Row1["TasaP"] = Retencion.TasaOCuota;
                        _Row1["ImporteP"] = Retencion.Importe;
                        _Row1["Relacion"] = _Uuid;

                        _Row1.Table.Rows.Add(_Row1);

                     }
                }
            }

            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }

        }

        /// <summary>
        /// Writes one CFDI_Relacionados header row, then one SAT_UUIDS_Relacionados row per related
        /// UUID, each pointing back to the header through IdCfdiRelacionado. It does nothing when
        /// there is no CfdiRelacionados node or no TipoRelacion.
        /// </summary>
        private void InsertCfdiRelacionados(CFDlibSerializer.Entities.Cfd33.Comprobante MyCfdv22, int _IdConcepto)
        {
            try
            {
                // _UUID holds the TipoComprobante text of the SAT_Importaciones row at position
                // _IdConcepto - 1. That text is what both tables receive in Relacion.
                string _UUID = dataSet.Tables["SAT_Importaciones"].Rows[_IdConcepto - 1]["TipoComprobante"].ToString();

                if (MyCfdv22.CfdiRelacionados != null)
                {

                    if (MyCfdv22.CfdiRelacionados.TipoRelacion != null)
                    {

                        DataRow _Row;
                        DataRow _Row1;

                        int _IdCfdiRelacionados = dataSet.Tables["CFDI_Relacionados"].Rows.Count + 1;

                        _Row = dataSet.Tables["CFDI_Relacionados"].NewRow();

                        _Row["ID"] = _IdCfdiRelacionados;
                        _Row["IdMaestra"] = DBNull.Value;
                        _Row["IdRow"] = _IdCfdiRelacionados;
                        _Row["Autorizado"] = DateTime.Now;
                        _Row["CuentaPago"] = DBNull.Value;
                        _Row["FechaPago"] = DBNull.Value;
                        _Row["Login"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                        _Row["RutaXML"] = DBNull.Value;
                        _Row["LOCKED"] = 0;
                        _Row["IdSistOrigen"] = 0;
                        _Row["Exportado"] = 1;

                        _Row["TipoRelacion"] = MyCfdv22.CfdiRelacionados.TipoRelacion;
                        _Row["Relacion"] = _UUID;
                        _Row["IdMaestra"] = _IdConcepto;
                        _Row.Table.Rows.Add(_Row);

                        foreach (CFDlibSerializer.Entities.Cfd33.ComprobanteCfdiRelacionadosCfdiRelacionado UUIDDatos in MyCfdv22.CfdiRelacionados.CfdiRelacionado)
                        {
                            if (UUIDDatos != null)
                            {
                                char[] separator = new char[] { ',' };

                                // One UUID field may hold several values: spaces are removed, the
                                // text is split on commas and empty pieces are dropped. For
                                // example, "A, B,," becomes "A,B,," and yields two rows, for A and
                                // B.
                                foreach (string Cadena in UUIDDatos.UUID.Replace(" ", string.Empty).Split(separator, StringSplitOptions.RemoveEmptyEntries))
                                {
                                    int _IdRow = dataSet.Tables["SAT_UUIDS_Relacionados"].Rows.Count + 1;

                                    _Row1 = dataSet.Tables["SAT_UUIDS_Relacionados"].NewRow();

                                    _Row1["ID"] = _IdRow;
                                    _Row1["IdMaestra"] = DBNull.Value;
                                    _Row1["IdRow"] = _IdRow;
                                    _Row1["Autorizado"] = DateTime.Now;
                                    _Row1["CuentaPago"] = DBNull.Value;
                                    _Row1["FechaPago"] = DBNull.Value;
                                    _Row1["Login"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                                    _Row1["RutaXML"] = DBNull.Value;
                                    _Row1["LOCKED"] = 0;
                                    _Row1["IdSistOrigen"] = 0;
                                    _Row1["Exportado"] = 1;

                                    _Row1["IdCfdiRelacionado"] = _IdCfdiRelacionados;
                                    // The type is read back from the header row at position
                                    // _IdCfdiRelacionados - 1. That is the row just added only
                                    // while CFDI_Relacionados rows are appended in order and never
                                    // removed.
                                    _Row1["TipoRelacion"] = dataSet.Tables["CFDI_Relacionados"].Rows[_IdCfdiRelacionados - 1]["TipoRelacion"].ToString();
                                    _Row1["Relacion"] = _UUID;
                                    _Row1["IdMaestra"] = _IdConcepto;
                                    _Row1["UUID"] = Cadena;
                                    _Row1.Table.Rows.Add(_Row1);
                                }

                            }
                        }
                    }

                }

            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
        }

        #region CFDv4
        /// <summary>
        /// Runs the import steps in a fixed order, feeding the master ID from the first step to all
        /// later ones and the ID from InsertComprobante33 to the concept and complement steps.
        /// Posicion is advanced only after each step succeeds, so on failure it counts the
        /// completed steps. For example, 2 means the master row and the related-CFDI rows were
        /// written but InsertComprobante33 failed.
        /// </summary>
        private void ImportComprobante(DataSet DatosXML, CFDlibSerializer.Entities.Cfd40.Comprobante MyCfdv40, String Path, String XmlTexto)
        {
            // IdCFDi stays 0 until InsertComprobante33 returns. The cleanup call therefore
            // receives 0 whenever the failure happens at or before that step.
            int IdMaestra = 0, IdCFDi = 0, Posicion = 0;
            try
            {
                IdMaestra = 0;
                IdCFDi = 0;
                Posicion = 0;

                IdMaestra = AddComprobanteRow(MyCfdv40, DatosXML, Path);
                Posicion = 1;
                InsertRelatedCfdiRows(MyCfdv40, IdMaestra);
                Posicion = 2;
                IdCFDi = InsertComprobante33(MyCfdv40, DatosXML, IdMaestra);
                Posicion = 3;
                InsertConceptRows(MyCfdv40, IdCFDi);
                Posicion = 4;
                AddComplementRows(MyCfdv40, IdMaestra);
                Posicion = 5;
                InsertXmlSourceRow(XmlTexto, IdMaestra);
                Posicion = 6;
                InsertXmlComplementRows(XmlTexto, IdMaestra);
                Posicion = 7;
                ImportComplements(MyCfdv40, IdMaestra);
                Posicion = 8;
                LoadXmlRows(Path, IdMaestra);
                Posicion = 9;
                LoadComplementData(MyCfdv40, IdMaestra, IdCFDi);
                Posicion = 10;
                ImportNominaRows(XmlTexto, null, null, MyCfdv40, IdMaestra, IdCFDi, DatosXML);
                Posicion = 11;
                InsertCfdiRelacionados(MyCfdv40, IdMaestra);
                Posicion = 12;

                // Assumes the row for this file is the last one in SAT_Importaciones. Its Path
                // value becomes the key passed to every optional catalog step below.
                var Id = dataSet.Tables["SAT_Importaciones"].Rows[dataSet.Tables["SAT_Importaciones"].Rows.Count - 1]["Path"].ToString();

                // Each LoaderSettings flag independently switches on one catalog step. These run
                // after Posicion reaches 12, so a failure here reports all core steps as done.
                if (LoaderSettings.Clients)
                {
                    AddReceptorRow33(MyCfdv40, Id);
                }

                if (LoaderSettings.Suppliers)
                {
                    AddEmisorRow33(MyCfdv40, Id);
                }

                if (LoaderSettings.Employees)
                {
                    AddNominaReceptorRow33(DatosXML, MyCfdv40, Id);
                }

                if (LoaderSettings.Products)
                {
                    AddConceptRows33(MyCfdv40, Id);
                }

                if (LoaderSettings.ProductSuppliers)
                {
                    AddConceptEmisorRows33(MyCfdv40, Id);
                }

                if (LoaderSettings.ProductEmployees)
                {
                    AddNominaDetailRows32(DatosXML, MyCfdv40, Id);
                }
            }
            catch (Exception Ex)
            {
                // Cleanup runs before the rethrow, and the original exception is kept as
                // InnerException.
                RemoveRelatedRows(IdMaestra, IdCFDi, Posicion, false);
                throw new Exception($"Error al guardar CFDv33, {Ex.Message}", Ex);
            }
        }

        /// <summary>
        /// Calls both comprobante-level tax inserters unconditionally. Unlike InsertConceptRows, it
        /// has no null check, so MyCfdv33.Impuestos with its Traslados and Retenciones lists must
        /// be non-null here.
        /// </summary>
        private void AddComplementRows(CFDlibSerializer.Entities.Cfd40.Comprobante MyCfdv33, int _IdConcepto)
        {
            try
            {
                InsertComprobanteTrasladoRows(MyCfdv33, _IdConcepto);
                InsertComprobanteRetencionRows(MyCfdv33, _IdConcepto);
            }

            catch (Exception Ex)
            {
                throw new Exception($"Error al generar Impuestos, {Ex.Message}");
            }
        }
        #endregion CFDv4
    }
}
