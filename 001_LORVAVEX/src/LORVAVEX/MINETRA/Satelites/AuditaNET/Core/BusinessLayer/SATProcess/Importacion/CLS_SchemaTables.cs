/*
 * Builds empty, typed ADO.NET table schemas for callers to fill, each holding CFDI-related fields
 * such as UUIDs, seals, tax rates and totals. Each static factory returns a new DataTable with a
 * fixed TableName and an ordered set of typed columns. StructureGenericDataset gathers twenty-six
 * of these tables into one DataSet, and StructureAditionalsDataset gathers seven catalog tables
 * into another. The nested Name class holds constants equal to the generic tables' names, so
 * callers can reach a table by name rather than by index. No state is kept between calls, and any
 * construction failure is rethrown as a plain Exception whose message names what failed.
 */
using System;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    /// <summary>
    /// Acts only as a container: every method is static and the nested classes hold only constants,
    /// so nothing depends on an instance and the factories can be called in any order and any
    /// number of times. Each call returns new objects that belong to no DataSet yet. This matters
    /// because a DataTable can belong to only one DataSet at a time, and adding the same table
    /// object to a second set makes DataTableCollection.Add throw ArgumentException.
    /// </summary>
    public class CLS_SchemaTables
    {
        /// <summary>
        /// Public parameterless constructor that only chains to object. The instance it creates
        /// holds no fields, and the static factories need no instance at all.
        /// </summary>
        public CLS_SchemaTables() : base() { }

        /// <summary>
        /// String keys for the generic set. Each of the twenty-six values equals the TableName
        /// passed by one factory that StructureGenericDataset adds, so
        /// ds.Tables[CLS_SchemaTables.Name.gMaestra] returns the table built by gMaestra(). Name
        /// lookups do not depend on the order in which tables were added, unlike ds.Tables[0].
        /// Because these are const fields, their values are copied into every assembly that reads
        /// them at compile time, so changing a value here means rebuilding those assemblies as
        /// well.
        /// </summary>
        public class Name
        {
            public const string gMaestra = "gMaestra";
            public const string gComprobanteENC = "gComprobanteENC";
            public const string gComprobanteDET = "gComprobanteDET";
            public const string ImpuestosTraslados = "ImpuestosTraslados";
            public const string ImpuestosRetenciones = "ImpuestosRetenciones";
            public const string ComplementosPagosPago = "ComplementosPagosPago";
            /// <summary>
            /// This value is the TableName produced by ComplementosPagosPagoTotales(); the
            /// factory's name is longer than the table's, and
            /// ds.Tables["ComplementosPagosPagoTotales"] would return null because
            /// DataTableCollection returns null for a name it does not hold.
            /// </summary>
            public const string ComplementosPagosTotales = "ComplementosPagosTotales";
            public const string ComplementosPagosDoctoRelacionado = "ComplementosPagosDoctoRelacionado";
            public const string ComplementosPagosImpuestos = "ComplementosPagosImpuestos";
            public const string ComplementosPagosTraslado = "ComplementosPagosTraslado";
            public const string ComplementosPagosRetencion = "ComplementosPagosRetencion";
            public const string gBitacora = "gBitacora";
            public const string gRecibos = "gRecibos";
            public const string ComercioExterior = "ComercioExterior";
            public const string ComercioExteriorMercancia = "ComercioExteriorMercancia";
            public const string MercanciaDescripcionEspecifica = "MercanciaDescripcionEspecifica";
            public const string ImpuestoProducto = "ImpuestoProducto";
            public const string AddendaNumOrden = "AddendaNumOrden";
            public const string ValesDeDespensaENC = "ValesDeDespensaENC";
            public const string ValesDeDespensaDET = "ValesDeDespensaDET";
            public const string EstadoDeCuentaCombustible = "EstadoDeCuentaCombustible";
            public const string ACuentaTerceros = "ACuentaTerceros";
            public const string TipoRelacionCFDI = "TipoRelacionCFDI";
            public const string UUIDRelacionadoCFDI = "UUIDRelacionadoCFDI";
            /// <summary>
            /// The member is called FailImportXml, but its value is FailImport, the TableName set
            /// by FailImport(), and that value is the one that finds the failure table in the
            /// generic set.
            /// </summary>
            public const string FailImportXml = "FailImport";
            /// <summary>
            /// The value is ResumenImport, which matches the table built by ResumenImport(), not
            /// the spelling of the member name.
            /// </summary>
            public const string ResumeImport = "ResumenImport";
        }

        /// <summary>
        /// Constant names used with the catalog set built by StructureAditionalsDataset. Like Name,
        /// these are compile-time constants copied into consuming assemblies. A lookup such as
        /// ds.Tables[value] returns null unless the value equals the TableName that the matching
        /// factory sets, so each value has to be checked against its factory.
        /// </summary>
        public class NameAditionals
        {
            public const string eClient = "eClient";
            public const string eSupplier = "eSupplier";
            public const string eEmployee = "eEmployee";
            public const string eProduct = "eProduct";
            public const string eProductSupplier = "eProductSupplier";
            public const string eProductEmployee = "eProductTrabajador";
            public const string AditionalBooksMaster = "AditionalBooksMaster";
        }

        /// <summary>
        /// Builds the main import DataSet with one new table from each of twenty-six factories,
        /// added in the listed order. As a result ds.Tables[0] is gMaestra and ds.Tables[25] is
        /// ResumenImport. This order differs from the order of the Name constants:
        /// ComplementosPagosPago comes before the totals table, and EstadoDeCuentaCombustible comes
        /// before the ValesDeDespensa pair. Code should therefore look tables up by name rather
        /// than by index. No DataRelation or foreign-key constraint is created between the tables,
        /// so nothing here checks that detail rows match header rows.
        /// </summary>
        public static DataSet StructureGenericDataset()
        {
            try
            {
                // The collection initializer calls Tables.Add once for each factory result.
                // DataTableCollection.Add throws DuplicateNameException for a second table with
                // the same TableName, so a factory added to this list needs a name that is not
                // already in it. If any factory throws, the tables after it are never built and
                // the half-filled DataSet is discarded.
                return new DataSet
                {
                    Tables = {
                    gMaestra(), gComprobanteENC(), gComprobanteDET(),
                    ImpuestosTraslados(), ImpuestosRetenciones(),
                    ComplementosPagosPago(), ComplementosPagosPagoTotales(), ComplementosPagosDoctoRelacionado(), ComplementosPagosImpuestos(), ComplementosPagosTraslado(), ComplementosPagosRetencion(),
                    gBitacora(), gRecibos(), ComercioExterior(), ComercioExteriorMercancia(), MercanciaDescripcionEspecifica(), ImpuestoProducto(), AddendaNumOrden(), 
                    EstadoDeCuentaCombustible(), ValesDeDespensaENC(), ValesDeDespensaDET(), ACuentaTerceros(), TipoRelacionCFDI(), UUIDRelacionadoCFDI(),FailImport(),
                    ResumenImport()
                    }
                };
            }
            catch (Exception ex)
            {
                // Wraps any failure in a plain Exception that carries only the original message
                // text. The original exception is not attached as InnerException, so its type and
                // stack trace do not reach the caller. Each factory also wraps its own failures,
                // so a failure inside gRecibos() reaches the caller as "No se creo DataSet
                // MGeneric: - No se creo DataTable gRecibos: - " followed by the first message.
                throw (new Exception("No se creo DataSet MGeneric: - " + ex.Message));
            }
        }

        /// <summary>
        /// Builds the catalog DataSet from seven factories in this order: AditionalBooksMaster,
        /// eClient, eSupplier, eEmployee, eProduct, eProductSupplier, eProductEmployee. Tables[0]
        /// is therefore AditionalBooksMaster. None of these tables carries the Numero/Fase/Etapa
        /// audit block used in the generic set. AditionalBooksMaster is the only one of the seven
        /// with a primary key.
        /// </summary>
        public static DataSet StructureAditionalsDataset()
        {
            try
            {
                // The three product tables share the same nineteen columns but get different
                // TableName values from their factories, which is what lets all three sit in one
                // DataTableCollection. Giving two of them the same name would make Add throw
                // DuplicateNameException.
                return new DataSet
                {
                    Tables = { AditionalBooksMaster(), eClient(), eSupplier(), eEmployee(), eProduct(), eProductSupplier(), eProductEmployee() }
                };
            }
            catch (Exception ex)
            {
                // Uses the same message prefix as StructureGenericDataset. The nested message from
                // the failing factory identifies which catalog table could not be built.
                throw (new Exception("No se creo DataSet MGeneric: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns a new table with the eleven shared columns followed by five specific ones.
        /// Beneficiario is a double, while Subtotal and Importe are strings, so amounts stored
        /// there keep exactly the text they were given. Arithmetic on them needs parsing first, and
        /// sorting those columns in a DataView compares characters, which puts "100.00" before
        /// "99.00".
        /// </summary>
        public static DataTable ACuentaTerceros()
        {
            try
            {
                // The first eleven columns, Numero through Importacion, repeat with the same names
                // and types in most tables of the generic set. They are decimal Numero, Fase,
                // Etapa, IdPeriodo and IdEjercicio, DateTime FechaRegistro and FechaModificacion,
                // two user strings, a bool Estatus and an int Importacion. Because the block is
                // identical, one routine can stamp these columns on any of those tables. Changing
                // a type in one table alone would make a value that fits elsewhere fail to convert
                // here.
                return new DataTable("ACuentaTerceros")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("Beneficiario", typeof(double)),
                        new DataColumn("RazonSocialPropietario", typeof(string)),
                        new DataColumn("RFC", typeof(string)),
                        new DataColumn("Subtotal", typeof(string)),
                        new DataColumn("Importe", typeof(string))
                    }
                };
            }
            catch (Exception ex)
            {
                // Each factory's message names its own table; when called from a dataset builder,
                // that builder's prefix is added in front of this text.
                throw (new Exception("No se creo DataTable ACuentaTerceros: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns a table for CFDI relation entries: the shared block plus three strings,
        /// TipoRelacion, UUIDRelacionado and RFC. UUIDs are kept as text, and DataTable.Select
        /// filters on UUIDRelacionado follow the table's CaseSensitive setting, which is false by
        /// default. Upper-case and lower-case spellings of the same UUID therefore match in such a
        /// filter.
        /// </summary>
        public static DataTable TipoRelacionCFDI()
        {
            try
            {
                return new DataTable("TipoRelacionCFDI")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("TipoRelacion", typeof(string)),
                        new DataColumn("UUIDRelacionado", typeof(string)),
                        new DataColumn("RFC", typeof(string))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable TipoRelacionCFDI: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns a table that adds a DateTime Fecha, UUID and RFC strings, a decimal Subtotal and
        /// a URLPDF string to the shared block. Subtotal is decimal here, a string in
        /// ACuentaTerceros and a double (SubTotal) in gMaestra, so copying the value between these
        /// tables involves a type conversion each time. A value such as 0.1 stays exact only in the
        /// decimal column.
        /// </summary>
        public static DataTable UUIDRelacionadoCFDI()
        {
            try
            {
                return new DataTable("UUIDRelacionadoCFDI")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("Fecha", typeof(System.DateTime)),
                        new DataColumn("UUID", typeof(string)),
                        new DataColumn("RFC", typeof(string)),
                        new DataColumn("Subtotal", typeof(decimal)),
                        new DataColumn("URLPDF", typeof(string))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable UUIDRelacionadoCFDI: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns the widest header table. After the shared block come comprobante identifiers and
        /// issuer and receiver fields as strings, then seal and certificate strings, four DateTime
        /// dates, a bool Descargado and thirteen double totals split by tax. TipoCambio is a string
        /// here, although several other tables hold TipoCambio as a double, so moving the value
        /// between them needs parsing. Columns are added in this exact order, which is the order
        /// Columns[i] indexes.
        /// </summary>
        public static DataTable gMaestra()
        {
            try
            {
                // Totals are double columns, which hold binary fractions: 0.1 + 0.2 gives
                // 0.30000000000000004 in a double, so comparing a computed total with a stored one
                // needs rounding. In a new row, date columns such as FechaCancelacion start as
                // DBNull.Value. Reading row.Field<DateTime>("FechaCancelacion") then throws
                // InvalidCastException, while row.Field<DateTime?> returns null.
                return new DataTable("gMaestra")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("Folio", typeof(string)),
                        new DataColumn("UUID", typeof(string)),
                        new DataColumn("Comprobante", typeof(string)),
                        new DataColumn("Serie", typeof(string)),
                        new DataColumn("TipoComprobante", typeof(string)),
                        new DataColumn("FormaPago", typeof(string)),
                        new DataColumn("MetodoPago", typeof(string)),
                        new DataColumn("Moneda", typeof(string)),
                        new DataColumn("TipoCambio", typeof(string)),
                        new DataColumn("LugarExpedicion", typeof(string)),
                        new DataColumn("CondicionesPago", typeof(string)),
                        new DataColumn("CuentaPago", typeof(string)),
                        new DataColumn("Importacion_Moneda", typeof(string)),

                        new DataColumn("RFCemisor", typeof(string)),
                        new DataColumn("NombreEmisor", typeof(string)),
                        new DataColumn("RegimenFiscal", typeof(string)),

                        new DataColumn("RFCReceptor", typeof(string)),
                        new DataColumn("NombreReceptor", typeof(string)),
                        new DataColumn("ResidenciaFiscalReceptor", typeof(string)),

                        new DataColumn("RFCProvCertif", typeof(string)),
                        new DataColumn("UsoCFDI", typeof(string)),
                        new DataColumn("SelloCFDI", typeof(string)),
                        new DataColumn("SelloSAT", typeof(string)),
                        new DataColumn("CFDI_Cert", typeof(string)),
                        new DataColumn("CFDI_NoCertificado", typeof(string)),
                        new DataColumn("TimbreFiscal_Cert", typeof(string)),
                        new DataColumn("TimbreFiscal_NoCertificado", typeof(string)),
                        new DataColumn("RegimenAduanero", typeof(string)),
                        new DataColumn("InformacionAduanera", typeof(string)),

                        new DataColumn("FechaEmision", typeof(System.DateTime)),
                        new DataColumn("FechaCertificacion", typeof(System.DateTime)),
                        new DataColumn("FechaCancelacion", typeof(System.DateTime)),
                        new DataColumn("FechaCalculada", typeof(System.DateTime)),
                        new DataColumn("Descargado", typeof(bool)),

                        new DataColumn("SubTotal", typeof(double)),
                        new DataColumn("Descuento", typeof(double)),
                        new DataColumn("TotalImpTrasladados", typeof(double)),
                        new DataColumn("TotalImpRetenidos", typeof(double)),
                        new DataColumn("Total", typeof(double)),
                        new DataColumn("Cedular", typeof(double)),
                        new DataColumn("TotalTransferidoIEPS", typeof(double)),
                        new DataColumn("TotalTransferidoIVA", typeof(double)),
                        new DataColumn("TotalTransferidoISR", typeof(double)),
                        new DataColumn("TotalTransferidoTUA", typeof(double)),
                        new DataColumn("TotalRetenidoIEPS", typeof(double)),
                        new DataColumn("TotalRetenidoIVA", typeof(double)),
                        new DataColumn("TotalRetenidoISR", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                // If a column definition throws, for example because a duplicate name was added,
                // the error reaches the caller here, already carrying the table name.
                throw (new Exception("No se creo DataTable gMaestra: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns the header table for parsed comprobantes: the shared block, thirty-four string
        /// fields, a DateTime FechaEmision and five double amounts. The cedular rates and amounts
        /// are strings (PorcRetencionCedular, TasaIVACedular, ImporteIVACedular, TasaISRCedular and
        /// ImporteISRCedular), while Cedular and RetencionCedular are doubles. Combining cedular
        /// figures therefore means parsing the string ones first.
        /// </summary>
        public static DataTable gComprobanteENC()
        {
            try
            {
                // DataColumnCollection compares names without regard to case when it checks for
                // duplicates. Adding a column named "subtotal" next to the existing Subtotal would
                // throw DuplicateNameException. The check runs when this initializer executes, so
                // a bad edit shows up as the wrapped message on the first call to this factory.
                return new DataTable("gComprobanteENC")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("RFCemisor", typeof(string)),
                        new DataColumn("UsoCFDI", typeof(string)),
                        new DataColumn("Folio", typeof(string)),
                        new DataColumn("Serie", typeof(string)),
                        new DataColumn("Version", typeof(string)),
                        new DataColumn("Certificado", typeof(string)),
                        new DataColumn("NoCertificado", typeof(string)),
                        new DataColumn("RFCProvCertif", typeof(string)),
                        new DataColumn("SelloCFDI", typeof(string)),
                        new DataColumn("SelloSAT", typeof(string)),
                        new DataColumn("Folio_Timbre", typeof(string)),
                        new DataColumn("RFCReceptor", typeof(string)),
                        new DataColumn("MetodoPago", typeof(string)),
                        new DataColumn("FormaPago", typeof(string)),
                        new DataColumn("TipoComprobante", typeof(string)),
                        new DataColumn("Comprobante", typeof(string)),
                        new DataColumn("Moneda", typeof(string)),
                        new DataColumn("TipoCambio", typeof(string)),
                        new DataColumn("LugarExpedicion", typeof(string)),
                        new DataColumn("CondicionesPago", typeof(string)),
                        new DataColumn("CuentaPago", typeof(string)),
                        new DataColumn("Importacion_Moneda", typeof(string)),
                        new DataColumn("TipoDocumento", typeof(string)),
                        new DataColumn("RFCProveedorCertificacion", typeof(string)),
                        new DataColumn("NombreEmisor", typeof(string)),
                        new DataColumn("NombreReceptor", typeof(string)),
                        new DataColumn("RegimenFiscal", typeof(string)),
                        new DataColumn("PorcRetencionCedular", typeof(string)),
                        new DataColumn("TasaIVACedular", typeof(string)),
                        new DataColumn("ImporteIVACedular", typeof(string)),
                        new DataColumn("TasaISRCedular", typeof(string)),
                        new DataColumn("ImporteISRCedular", typeof(string)),
                        new DataColumn("ResidenciaFiscalReceptor", typeof(string)),
                        new DataColumn("NumRegIdTribReceptor", typeof(string)),

                        new DataColumn("FechaEmision", typeof(System.DateTime)),
                        new DataColumn("Subtotal", typeof(double)),
                        new DataColumn("Descuento", typeof(double)),
                        new DataColumn("Cedular", typeof(double)),
                        new DataColumn("RetencionCedular", typeof(double)),
                        new DataColumn("Otro", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable gComprobanteENC: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns the line-item table. It begins with DET_Numero and then Numero, both decimal, so
        /// each row carries its own line number plus the Numero it shares with the header tables.
        /// It has only nine leading audit columns, in a different order, and lacks
        /// UsuarioModificacion, IdPeriodo and IdEjercicio. Setting row["IdPeriodo"] on this table
        /// throws ArgumentException because the column does not belong to it.
        /// </summary>
        public static DataTable gComprobanteDET()
        {
            try
            {
                // Unit, description and product or unit keys are strings. Quantity, unit price,
                // the five tax percentages, line amount and discount are doubles. A line amount
                // rebuilt as CantidadDET × ValorUnitario therefore carries binary rounding and
                // should be rounded before it is compared with ImporteDET.
                return new DataTable("gComprobanteDET")
                {
                    Columns =
                    {
                        new DataColumn("DET_Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("UnidadDET", typeof(string)),
                        new DataColumn("Descripcion", typeof(string)),
                        new DataColumn("NoIdentificacion", typeof(string)),
                        new DataColumn("ClaveProdServ", typeof(string)),
                        new DataColumn("ClaveUnidad", typeof(string)),
                        new DataColumn("Media", typeof(string)),
                        new DataColumn("PedimentoAduanal", typeof(string)),
                        new DataColumn("CantidadDET", typeof(double)),
                        new DataColumn("ValorUnitario", typeof(double)),
                        new DataColumn("PorciIVAEfect", typeof(double)),
                        new DataColumn("PorciIEPSEfect", typeof(double)),
                        new DataColumn("PorciIVARetenido", typeof(double)),
                        new DataColumn("PorciTasaIVARetenido", typeof(double)),
                        new DataColumn("PorciTasaISRRetenido", typeof(double)),
                        new DataColumn("ImporteDET", typeof(double)),
                        new DataColumn("Descuento", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                // Same wrapping pattern as the other factories: the original message is kept, and
                // the exception type and stack trace are not.
                throw (new Exception("No se creo DataTable gComprobanteDET: - " + ex.Message));
            }
        }
        /// <summary>
        /// Returns the transferred-tax table: Impuesto and TipoFactor strings, then TasaOCuota,
        /// ImporteEfectivo, BaseEfectivo and Descuento as doubles. The payment-complement transfer
        /// table keeps TasaOCuota and Importe as strings instead, so the two tax tables cannot be
        /// filtered with the same typed comparisons.
        /// </summary>
        public static DataTable ImpuestosTraslados()
        {
            try
            {
                return new DataTable("ImpuestosTraslados")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("Impuesto", typeof(string)),
                        new DataColumn("TipoFactor", typeof(string)),
                        new DataColumn("TasaOCuota", typeof(double)),
                        new DataColumn("ImporteEfectivo", typeof(double)),
                        new DataColumn("BaseEfectivo", typeof(double)),
                        new DataColumn("Descuento", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable ImpuestosTraslados: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns the withheld-tax table, a narrower version of ImpuestosTraslados with only
        /// Impuesto, TasaOCuota and ImporteEfectivo after the shared block. It has no TipoFactor,
        /// BaseEfectivo or Descuento column. A routine that writes both kinds of tax rows must
        /// leave those three unset here, because DataRow throws ArgumentException for a column name
        /// the table does not hold.
        /// </summary>
        public static DataTable ImpuestosRetenciones()
        {
            try
            {
                return new DataTable("ImpuestosRetenciones")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("Impuesto", typeof(string)),
                        new DataColumn("TasaOCuota", typeof(double)),
                        new DataColumn("ImporteEfectivo", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable ImpuestosRetenciones: - " + ex.Message));
            }
        }

        //**Complemento de Pagos**
        //Tabla total de pagos
        public static DataTable ComplementosPagosPagoTotales()
        {
            try
            {
                // Builds the payment totals table, whose TableName is ComplementosPagosTotales.
                // Every column after the shared block is decimal: three withholding totals, a base
                // and a tax column for each IVA rate (16, 8 and 0), an exempt base with no tax
                // column, MontoTotalPagos and TipoCambio. Decimal keeps amounts exact, so 1000.00m
                // × 0.16m equals a stored 160.00m, because decimal equality ignores the number of
                // trailing zeros.
                return new DataTable("ComplementosPagosTotales")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("TotalRetencionesIVA", typeof(decimal)),
                        new DataColumn("TotalRetencionesISR", typeof(decimal)),
                        new DataColumn("TotalRetencionesIEPS", typeof(decimal)),
                        new DataColumn("TotalTrasladosBaseIVA16", typeof(decimal)),
                        new DataColumn("TotalTrasladosImpuestoIVA16", typeof(decimal)),
                        new DataColumn("TotalTrasladosBaseIVA8", typeof(decimal)),
                        new DataColumn("TotalTrasladosImpuestoIVA8", typeof(decimal)),
                        new DataColumn("TotalTrasladosBaseIVA0", typeof(decimal)),
                        new DataColumn("TotalTrasladosImpuestoIVA0", typeof(decimal)),
                        new DataColumn("TotalTrasladosBaseIVAExento", typeof(decimal)),
                        new DataColumn("MontoTotalPagos", typeof(decimal)),
                        new DataColumn("TipoCambio", typeof(decimal))
                    }
                };
            }
            catch (Exception ex)
            {
                // The message uses the factory's name, not the table's name, so it reads
                // ComplementosPagosPagoTotales even though the table is ComplementosPagosTotales.
                throw (new Exception("No se creo DataTable ComplementosPagosPagoTotales: - " + ex.Message));
            }
        }

        //Tabla pago
        public static DataTable ComplementosPagosPago()
        {
            try
            {
                // Returns the payment table. FormaDePagoP, Moneda, TipoCambioP, the account and
                // bank fields, CadenaPago, SelloPago, FechaPago and Monto are all strings, while
                // TipoCambio is a double. The same exchange rate can therefore appear in one row
                // both as text and as a number. Any arithmetic on Monto, and any date comparison
                // on FechaPago, requires parsing first.
                return new DataTable("ComplementosPagosPago")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("FormaDePagoP", typeof(string)),
                        new DataColumn("Moneda", typeof(string)),
                        new DataColumn("TipoCambioP", typeof(string)),
                        new DataColumn("CuentaOrdenante", typeof(string)),
                        new DataColumn("CuentaBeneficiario", typeof(string)),
                        new DataColumn("FechaPago", typeof(string)),
                        new DataColumn("RFCEmisorCuentaOrdenante", typeof(string)),
                        new DataColumn("RFCEmisorCtaBen", typeof(string)),
                        new DataColumn("NomBancoOrdExt", typeof(string)),
                        new DataColumn("CadenaPago", typeof(string)),
                        new DataColumn("SelloPago", typeof(string)),
                        new DataColumn("Monto", typeof(string)),
                        new DataColumn("TipoCambio", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable ComplementosPagosPago: - " + ex.Message));
            }
        }

        //Tabla Docto relacionado
        public static DataTable ComplementosPagosDoctoRelacionado()
        {
            try
            {
                // Returns the related-document table, in which IdDocumento, both currency fields,
                // EquivalenciaDR, NumParcialidad and the three balance amounts are strings. With
                // ImpSaldoAnt "1000.00" and ImpPagado "400.00", checking that ImpSaldoInsoluto is
                // 600.00 requires parsing all three, because the table enforces no rule between
                // them. Folio and Serie columns let a row be identified without a join.
                return new DataTable("ComplementosPagosDoctoRelacionado")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("IdDocumento", typeof(string)),
                        new DataColumn("Moneda", typeof(string)),
                        new DataColumn("MonedaP", typeof(string)),
                        new DataColumn("EquivalenciaDR", typeof(string)),
                        new DataColumn("NumParcialidad", typeof(string)),
                        new DataColumn("ImpSaldoAnt", typeof(string)),
                        new DataColumn("ImpPagado", typeof(string)),
                        new DataColumn("ImpSaldoInsoluto", typeof(string)),
                        new DataColumn("Folio", typeof(string)),
                        new DataColumn("Serie", typeof(string)),
                        new DataColumn("TipoCambio", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable ComplementosPagosDoctoRelacionado: - " + ex.Message));
            }
        }

        //Tabla ImpuestosP
        public static DataTable ComplementosPagosImpuestos()
        {
            try
            {
                // Returns the payment tax summary: string totals for withheld and transferred
                // taxes, plus a double TipoCambio. It has no per-tax columns. Those values sit in
                // ComplementosPagosTraslado and ComplementosPagosRetencion, which share only the
                // shared block and TipoCambio with it.
                return new DataTable("ComplementosPagosImpuestos")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("TotalImpuestosRetenidos", typeof(string)),
                        new DataColumn("TotalImpuestosTraslados", typeof(string)),
                        new DataColumn("TipoCambio", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable ComplementosPagosImpuestos: - " + ex.Message));
            }
        }

        //Tabla traslado
        public static DataTable ComplementosPagosTraslado()
        {
            try
            {
                // Returns per-tax transfer rows for payments. Impuesto, TipoFactor, TasaOCuota and
                // Importe are all strings, and Serie and Folio repeat the comprobante identifiers.
                // A rate stored as the text "0.160000" stays that text, so Select("TasaOCuota =
                // '0.16'") finds no match, because the comparison is between strings and not
                // numbers.
                return new DataTable("ComplementosPagosTraslado")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("Impuesto", typeof(string)),
                        new DataColumn("TipoFactor", typeof(string)),
                        new DataColumn("TasaOCuota", typeof(string)),
                        new DataColumn("Importe", typeof(string)),
                        new DataColumn("Serie", typeof(string)),
                        new DataColumn("Folio", typeof(string)),
                        new DataColumn("TipoCambio", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable ComplementosPagosTraslado: - " + ex.Message));
            }
        }

        //Tabla ComplementosPagosRetencion
        public static DataTable ComplementosPagosRetencion()
        {
            try
            {
                // Returns per-tax withholding rows for payments. ImporteP is a string, TasaOCuotaP
                // a decimal and TipoCambio a double, so one row mixes three representations of
                // numbers. Importacion_Moneda is a string, while Importacion from the shared block
                // is an int. Lookups need the full name, because the two names differ only by
                // their suffix.
                return new DataTable("ComplementosPagosRetencion")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("Impuesto", typeof(string)),
                        new DataColumn("ImporteP", typeof(string)),
                        new DataColumn("TipoCambio", typeof(double)),
                        new DataColumn("Serie", typeof(string)),
                        new DataColumn("Folio", typeof(string)),
                        new DataColumn("TasaOCuotaP", typeof(decimal)),
                        new DataColumn("Importacion_Moneda", typeof(string))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable ComplementosPagosRetencion: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns the log table: the shared block, FechaHoraTimbrado, four strings with a _B
        /// suffix and a double TipoCambio. FechaHoraTimbrado is text, so comparing two values
        /// compares characters, and the result matches time order only when both use the same
        /// sortable format. Usuario_B is a separate column from the shared Usuario, and a second
        /// column named Usuario would throw DuplicateNameException.
        /// </summary>
        public static DataTable gBitacora()
        {
            try
            {
                return new DataTable("gBitacora")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("FechaHoraTimbrado", typeof(string)),
                        new DataColumn("Usuario_B", typeof(string)),
                        new DataColumn("Serie_B", typeof(string)),
                        new DataColumn("NoCertificado_B", typeof(string)),
                        new DataColumn("MotivoCancelacion_B", typeof(string)),
                        new DataColumn("TipoCambio", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable gBitacora: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns the broadest receipt table: after the shared block come fifty-seven strings,
        /// four DateTime columns and eleven doubles. The strings cover issuer, payment, seal,
        /// person, worker and notice fields. FechaTimbrado and FechaEntregaOficio are strings,
        /// while FechaEmision, Fecha, FechaIngreso and FechaAntiguedad are DateTime, so similar
        /// values need parsing in some columns and not in others.
        /// </summary>
        public static DataTable gRecibos()
        {
            try
            {
                // Monto is a string and Importe a double in the same row. Totals built from this
                // table must pick one of them and parse Monto when it is used; for example,
                // "1250.50" must be parsed before it can be added to 1250.5.
                return new DataTable("gRecibos")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("RFCemisor", typeof(string)),
                        new DataColumn("NombreEmisor", typeof(string)),
                        new DataColumn("RegimenFiscal", typeof(string)),
                        new DataColumn("LugarEmision", typeof(string)),
                        new DataColumn("MetodoPago", typeof(string)),
                        new DataColumn("Folio", typeof(string)),
                        new DataColumn("Periodo", typeof(string)),
                        new DataColumn("Estado", typeof(string)),
                        new DataColumn("Serie", typeof(string)),
                        new DataColumn("NoPago", typeof(string)),
                        new DataColumn("MetodoRegistro", typeof(string)),
                        new DataColumn("ConceptoAplicado", typeof(string)),
                        new DataColumn("CajaRecaudadora", typeof(string)),
                        new DataColumn("AplicacionIngreso", typeof(string)),
                        new DataColumn("URLTimbrado", typeof(string)),
                        new DataColumn("URLPDF", typeof(string)),
                        new DataColumn("SelloCFDI", typeof(string)),
                        new DataColumn("NoCertificado", typeof(string)),
                        new DataColumn("Certificado", typeof(string)),
                        new DataColumn("UUID", typeof(string)),
                        new DataColumn("SelloSAT", typeof(string)),
                        new DataColumn("FechaTimbrado", typeof(string)),
                        new DataColumn("RFCProvCertif", typeof(string)),
                        new DataColumn("Monto", typeof(string)),
                        new DataColumn("Version", typeof(string)),
                        new DataColumn("DependenciaEntidad", typeof(string)),
                        new DataColumn("ReferenciaNumerica", typeof(string)),
                        new DataColumn("ClaveRetencion", typeof(string)),
                        new DataColumn("NumeroOperacion", typeof(string)),
                        new DataColumn("LlavePago", typeof(string)),
                        new DataColumn("ClavePago", typeof(string)),
                        new DataColumn("ClaveRecaudadora", typeof(string)),
                        new DataColumn("Nombre", typeof(string)),
                        new DataColumn("Apellido1", typeof(string)),
                        new DataColumn("Apellido2", typeof(string)),
                        new DataColumn("Curp", typeof(string)),
                        new DataColumn("CentroCostosTrabajador", typeof(string)),
                        new DataColumn("UnidadSustantivaTrabajador", typeof(string)),
                        new DataColumn("UnidadAdministrativaTrabajador", typeof(string)),
                        new DataColumn("NumeroSeguroSocialTrabajador", typeof(string)),
                        new DataColumn("PuestoTrabajador", typeof(string)),
                        new DataColumn("ClavePlaza", typeof(string)),
                        new DataColumn("TipoNomina", typeof(string)),
                        new DataColumn("ClaveCorta", typeof(string)),
                        new DataColumn("Ente", typeof(string)),
                        new DataColumn("CargaTrabajo", typeof(string)),
                        new DataColumn("NumeroContrato", typeof(string)),
                        new DataColumn("RFCTrabajador", typeof(string)),
                        new DataColumn("Diferencias", typeof(string)),
                        new DataColumn("AntiguedadTrabajador", typeof(string)),
                        new DataColumn("RFCEntidadEmisora", typeof(string)),
                        new DataColumn("TipoDocumento", typeof(string)),
                        new DataColumn("RFCNotificador", typeof(string)),
                        new DataColumn("NumeroOficio", typeof(string)),
                        new DataColumn("FechaEntregaOficio", typeof(string)),
                        new DataColumn("CalendarioOperador", typeof(string)),
                        new DataColumn("VigenciaOperador", typeof(string)),

                        new DataColumn("FechaEmision", typeof(System.DateTime)),
                        new DataColumn("Fecha", typeof(System.DateTime)),
                        new DataColumn("FechaIngreso", typeof(DateTime)),
                        new DataColumn("FechaAntiguedad", typeof(DateTime)),

                        new DataColumn("Importe", typeof(double)),
                        new DataColumn("SueldoDiario", typeof(double)),
                        new DataColumn("SueldoDiarioIntegrado", typeof(double)),
                        new DataColumn("SalarioVariable", typeof(double)),
                        new DataColumn("SalarioFijo", typeof(double)),
                        new DataColumn("ValorMercancia", typeof(double)),
                        new DataColumn("SubTotalMercancia", typeof(double)),
                        new DataColumn("DescuentoMercancia", typeof(double)),
                        new DataColumn("PorIVATrasladadoMercancia", typeof(double)),
                        new DataColumn("ImpTotalTrasladadoMercancia", typeof(double)),
                        new DataColumn("ImporteMercancia", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                // Any DuplicateNameException from this long column list is reported through this
                // message, with the failing table named in the text.
                throw (new Exception("No se creo DataTable gRecibos: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns the foreign-trade header: the shared block, twelve string fields and four
        /// doubles (TipoCambioUSD, TotalUSD, TipoCambioUSD_Moneda and TipoCambio). Cliente_Numero
        /// and Proveedor_Numero are strings, while the shared Numero is decimal. Matching one
        /// against the other therefore needs a conversion; for example, "15" must be parsed to 15
        /// before it can be compared with Numero.
        /// </summary>
        public static DataTable ComercioExterior()
        {
            try
            {
                return new DataTable("ComercioExterior")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("Campo", typeof(string)),
                        new DataColumn("Cliente_Numero", typeof(string)),
                        new DataColumn("CveDestinatario", typeof(string)),
                        new DataColumn("TipoOperacion", typeof(string)),
                        new DataColumn("Proveedor_Numero", typeof(string)),
                        new DataColumn("NumCertificado", typeof(string)),
                        new DataColumn("Descripcion_Operacion", typeof(string)),
                        new DataColumn("CveProducto_Operacion", typeof(string)),
                        new DataColumn("CveUnidad_Operacion", typeof(string)),
                        new DataColumn("OperacionGlobalPeriodicidad", typeof(string)),
                        new DataColumn("OperacionGlobalMeses", typeof(string)),
                        new DataColumn("Importacion_Moneda", typeof(string)),
                        new DataColumn("TipoCambioUSD", typeof(double)),
                        new DataColumn("TotalUSD", typeof(double)),
                        new DataColumn("TipoCambioUSD_Moneda", typeof(double)),
                        new DataColumn("TipoCambio", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable ComercioExterior: - " + ex.Message));
            }
        }
        
        /// <summary>
        /// Returns goods rows for foreign trade. NoIdentificacion_Mcia, FraccionArancelaria_Mcia
        /// and CantidadAduana_Mcia are strings, and the three value columns and TipoCambio are
        /// doubles. Multiplying ValorUnitarioAduana_Mcia by CantidadAduana_Mcia therefore needs the
        /// quantity parsed first, for example "4" to 4.0.
        /// </summary>
        public static DataTable ComercioExteriorMercancia()
        {
            try
            {
                return new DataTable("ComercioExteriorMercancia")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("NoIdentificacion_Mcia", typeof(string)),
                        new DataColumn("FraccionArancelaria_Mcia", typeof(string)),
                        new DataColumn("CantidadAduana_Mcia", typeof(string)),
                        new DataColumn("ValorUnitarioAduana_Mcia", typeof(double)),
                        new DataColumn("ValorDolares_Mcia", typeof(double)),
                        new DataColumn("ValorTotalDolares_Mcia", typeof(double)),
                        new DataColumn("TipoCambio", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable ComercioExteriorMercancia: - " + ex.Message));
            }
        }


        /// <summary>
        /// Returns goods-description rows with four strings (Marca_Mcia, Modelo_Mcia,
        /// SubModelo_Mcia, NumeroSerie_Mcia) and a double TipoCambio. Apart from the shared block
        /// and TipoCambio, it has no column in common with ComercioExteriorMercancia, so
        /// NoIdentificacion_Mcia cannot be used to tie a row here to a goods row.
        /// </summary>
        public static DataTable MercanciaDescripcionEspecifica()
        {
            try
            {
                return new DataTable("MercanciaDescripcionEspecifica")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("Marca_Mcia", typeof(string)),
                        new DataColumn("Modelo_Mcia", typeof(string)),
                        new DataColumn("SubModelo_Mcia", typeof(string)),
                        new DataColumn("NumeroSerie_Mcia", typeof(string)),
                        new DataColumn("TipoCambio", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable MercanciaDescripcionEspecifica: - " + ex.Message));
            }
        }


        /// <summary>
        /// Returns a per-product tax table with a _P suffix on each specific column.
        /// TasaIvaPorcDescVentaPrimFinal_P is decimal, ImpuestoFederal_P, TipoImpuesto_P and
        /// TasaIsanEliminar_P are strings, and the remaining three are doubles. Rate-like values
        /// therefore sit in three different types within one row.
        /// </summary>
        public static DataTable ImpuestoProducto()
        {
            try
            {
                return new DataTable("ImpuestoProducto")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("TasaIvaPorcDescVentaPrimFinal_P", typeof(decimal)),
                        new DataColumn("ImpuestoFederal_P", typeof(string)),
                        new DataColumn("TipoImpuesto_P", typeof(string)),
                        new DataColumn("TasaIsanEliminar_P", typeof(string)),
                        new DataColumn("FactorImpuestoIvaFisicasFin_P", typeof(double)),
                        new DataColumn("AliqImpuestoEspProd_P", typeof(double)),
                        new DataColumn("AliqFijaProducto_P", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable ImpuestoProducto: - " + ex.Message));
            }
        }


        /// <summary>
        /// Returns the order-number table: the shared block plus two strings, NumeroOrden and ID.
        /// Because column-name checks ignore case, a future column named "Id" would collide with ID
        /// and throw DuplicateNameException, while IdPeriodo and IdEjercicio are distinct names and
        /// do not collide.
        /// </summary>
        public static DataTable AddendaNumOrden()
        {
            try
            {
                return new DataTable("AddendaNumOrden")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("NumeroOrden", typeof(string)),
                        new DataColumn("ID", typeof(string))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable AddendaNumOrden: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns an account-statement table with NumeroCuenta, SubCuenta and Tarjeta as strings
        /// and Subtotal as a double. Keeping the identifiers as text preserves leading zeros:
        /// "0012" stays "0012", while a numeric column would store 12.
        /// </summary>
        public static DataTable EstadoDeCuentaCombustible()
        {
            try
            {
                return new DataTable("EstadoDeCuentaCombustible")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("NumeroCuenta", typeof(string)),
                        new DataColumn("SubCuenta", typeof(string)),
                        new DataColumn("Tarjeta", typeof(string)),
                        new DataColumn("Subtotal", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable EstadoDeCuentaCombustible: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns the voucher header table. NumeroCuenta, TotalCargos, TotalAbonos and Moneda are
        /// strings, and BaseIva and ImporteIva are doubles. A net figure of charges minus credits
        /// needs both totals parsed; for example, "500.00" and "200.00" give 300.
        /// </summary>
        public static DataTable ValesDeDespensaENC()
        {
            try
            {
                return new DataTable("ValesDeDespensaENC")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("UsuarioModificacion", typeof(string)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("IdPeriodo", typeof(decimal)),
                        new DataColumn("IdEjercicio", typeof(decimal)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("NumeroCuenta", typeof(string)),
                        new DataColumn("TotalCargos", typeof(string)),
                        new DataColumn("TotalAbonos", typeof(string)),
                        new DataColumn("Moneda", typeof(string)),
                        new DataColumn("BaseIva", typeof(double)),
                        new DataColumn("ImporteIva", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable ValesDeDespensaENC: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns voucher detail rows with the same nine-column opening as gComprobanteDET
        /// (DET_Numero, Fase, Numero and the rest), without UsuarioModificacion, IdPeriodo or
        /// IdEjercicio. Cantidad is a string, Fecha a DateTime and Comercio a double. Looking up a
        /// column by name falls back to a case-insensitive match, so row["RFC"] reaches the Rfc
        /// column.
        /// </summary>
        public static DataTable ValesDeDespensaDET()
        {
            try
            {
                return new DataTable("ValesDeDespensaDET")
                {
                    Columns =
                    {
                        new DataColumn("DET_Numero", typeof(decimal)),
                        new DataColumn("Fase", typeof(decimal)),
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("Etapa", typeof(decimal)),
                        new DataColumn("FechaRegistro", typeof(System.DateTime)),
                        new DataColumn("FechaModificacion", typeof(System.DateTime)),
                        new DataColumn("Estatus", typeof(bool)),
                        new DataColumn("Usuario", typeof(string)),
                        new DataColumn("Importacion", typeof(int)),

                        new DataColumn("Cantidad", typeof(string)),
                        new DataColumn("Unidad", typeof(string)),
                        new DataColumn("Identificador", typeof(string)),
                        new DataColumn("Rfc", typeof(string)),
                        new DataColumn("Nombre", typeof(string)),
                        new DataColumn("Fecha", typeof(System.DateTime)),
                        new DataColumn("Comercio", typeof(double))
                    }
                };
            }
            catch (Exception ex)
            {
                // Same wrapping pattern as the other factories: the message names this table and
                // keeps only the original text.
                throw (new Exception("No se creo DataTable ValesDeDespensaDET: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns a client catalog table with no audit block and no primary key, so nothing stops
        /// two rows from having the same RFCemisor. Credito, Moneda and RegimenFiscal are int
        /// columns and Metodo_Pago is a bool. Assigning the string "601" to RegimenFiscal stores
        /// 601, while assigning "N/A" throws ArgumentException because the text cannot convert to
        /// int.
        /// </summary>
        public static DataTable eClient()
        {
            try
            { 
                return new DataTable("eClient")
                {
                    Columns =
                    {
                        new DataColumn("Descripcion", typeof(string)),
                        new DataColumn("RFCemisor", typeof(string)),
                        new DataColumn("NumRegIdTrib", typeof(string)),
                        new DataColumn("NombreReceptor", typeof(string)),
                        new DataColumn("DomicilioFiscal", typeof(string)),
                        new DataColumn("Email", typeof(string)),
                        new DataColumn("ResidenciaFiscal", typeof(string)),
                        new DataColumn("Pais", typeof(string)),
                        new DataColumn("Estado", typeof(string)),
                        new DataColumn("Municipio", typeof(string)),
                        new DataColumn("Contacto", typeof(string)),
                        new DataColumn("Telefono", typeof(string)),
                        new DataColumn("Celular", typeof(string)),
                        new DataColumn("Direccion", typeof(string)),
                        new DataColumn("Descripcion1", typeof(string)),
                        new DataColumn("Descripcion2", typeof(string)),
                        new DataColumn("Descripcion3", typeof(string)),
                        new DataColumn("Descripcion4", typeof(string)),
                        new DataColumn("Credito", typeof(int)),
                        new DataColumn("Moneda", typeof(int)),
                        new DataColumn("Descripcion5", typeof(string)),
                        new DataColumn("RegimenFiscal", typeof(int)),
                        new DataColumn("Metodo_Pago", typeof(bool)),
                        new DataColumn("Descripcion6", typeof(string)),
                        new DataColumn("CodigoPostal", typeof(string)),
                        new DataColumn("CuentaContable", typeof(string)),
                        new DataColumn("ClaveCliente", typeof(string)),
                        new DataColumn("CodigoInternacional", typeof(string))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable eClient: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns the supplier catalog in the same style as eClient, but with Colonia inserted
        /// after Municipio, the Descripcion3–6 fields moved, and ClaveProveedor in place of
        /// ClaveCliente, for twenty-nine columns against twenty-eight. Copying rows between the two
        /// by position would shift every value after Municipio. Copying by column name works for
        /// the names the two tables share.
        /// </summary>
        public static DataTable eSupplier()
        {
            try
            {
                return new DataTable("eSupplier")
                {
                    Columns =
                    {
                        new DataColumn("Descripcion", typeof(string)),
                        new DataColumn("RFCemisor", typeof(string)),
                        new DataColumn("NumRegIdTrib", typeof(string)),
                        new DataColumn("NombreReceptor", typeof(string)),
                        new DataColumn("DomicilioFiscal", typeof(string)),
                        new DataColumn("Email", typeof(string)),
                        new DataColumn("ResidenciaFiscal", typeof(string)),
                        new DataColumn("Pais", typeof(string)),
                        new DataColumn("Estado", typeof(string)),
                        new DataColumn("Municipio", typeof(string)),
                        new DataColumn("Colonia", typeof(string)),
                        new DataColumn("Contacto", typeof(string)),
                        new DataColumn("Telefono", typeof(string)),
                        new DataColumn("Celular", typeof(string)),
                        new DataColumn("Direccion", typeof(string)),
                        new DataColumn("Descripcion1", typeof(string)),
                        new DataColumn("Descripcion2", typeof(string)),
                        new DataColumn("Credito", typeof(int)),
                        new DataColumn("Moneda", typeof(int)),
                        new DataColumn("Descripcion3", typeof(string)),
                        new DataColumn("RegimenFiscal", typeof(int)),
                        new DataColumn("Metodo_Pago", typeof(bool)),
                        new DataColumn("Descripcion4", typeof(string)),
                        new DataColumn("Descripcion5", typeof(string)),
                        new DataColumn("Descripcion6", typeof(string)),
                        new DataColumn("CodigoPostal", typeof(string)),
                        new DataColumn("CuentaContable", typeof(string)),
                        new DataColumn("ClaveProveedor", typeof(string)),
                        new DataColumn("CodigoInternacional", typeof(string))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable eSupplier: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns the employee catalog: twenty columns, all strings except the DateTime
        /// FechaDeIngresoLaboral. CLABE and NumeroSeguridadSocial are text, so leading zeros
        /// survive. The column is named EMail here, but row["Email"] still finds it through the
        /// case-insensitive fallback of column lookup.
        /// </summary>
        public static DataTable eEmployee()
        {
            try
            {
                return new DataTable("eEmployee")
                {
                    Columns =
                    {
                        new DataColumn("NumeroProveedor", typeof(string)),
                        new DataColumn("RFCemisor", typeof(string)),
                        new DataColumn("RFCReceptor", typeof(string)),
                        new DataColumn("NombreEmpleado", typeof(string)),
                        new DataColumn("EMail", typeof(string)),
                        new DataColumn("Estado", typeof(string)),
                        new DataColumn("Municipio", typeof(string)),
                        new DataColumn("FechaDeIngresoLaboral", typeof(DateTime)),
                        new DataColumn("Colonia", typeof(string)),
                        new DataColumn("IndicadorDeActividad", typeof(string)),
                        new DataColumn("NumeroSeguridadSocial", typeof(string)),
                        new DataColumn("TipoDeContrato", typeof(string)),
                        new DataColumn("TipoDeJornada", typeof(string)),
                        new DataColumn("TipoDeRegimen", typeof(string)),
                        new DataColumn("CLABE", typeof(string)),
                        new DataColumn("Transportista", typeof(string)),
                        new DataColumn("NumeroDeLicencia", typeof(string)),
                        new DataColumn("RFCOperador", typeof(string)),
                        new DataColumn("ClaveOperador", typeof(string)),
                        new DataColumn("NumeroDeEmpleado", typeof(string))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable eEmployee: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns the product catalog: nineteen columns with prices and costs as decimal,
        /// UltimaEntrada as DateTime and Activo as bool. No primary key is set, so a second row
        /// with the same Codigo is accepted and Rows.Find cannot be used on this table.
        /// </summary>
        public static DataTable eProduct()
        {
            try
            {
                // Decimal prices keep exact cents: 19.99m × 3 is exactly 59.97m, so totals built
                // from these columns need no tolerance when compared.
                return new DataTable("eProduct")
                {
                    Columns =
                    {
                        new DataColumn("Codigo", typeof(string)),
                        new DataColumn("Concepto", typeof(string)),
                        new DataColumn("Descripcion", typeof(string)),
                        new DataColumn("Precio", typeof(decimal)),
                        new DataColumn("CostoPromedio", typeof(decimal)),
                        new DataColumn("Descripcion2", typeof(string)),
                        new DataColumn("Alias", typeof(string)),
                        new DataColumn("CodigoDeBarras", typeof(string)),
                        new DataColumn("UnidadClasificacionSAT", typeof(string)),
                        new DataColumn("ClaveProdServCFDI", typeof(string)),
                        new DataColumn("ClaveUnidad", typeof(string)),
                        new DataColumn("PrecioPromedio", typeof(decimal)),
                        new DataColumn("Precio2", typeof(decimal)),
                        new DataColumn("Precio3", typeof(decimal)),
                        new DataColumn("Precio4", typeof(decimal)),
                        new DataColumn("PrecioTasaIVA", typeof(decimal)),
                        new DataColumn("Costo", typeof(decimal)),
                        new DataColumn("UltimaEntrada", typeof(DateTime)),
                        new DataColumn("Activo", typeof(bool))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable eProduct: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns a table whose columns match eProduct in name, type and order. Because the
        /// columns line up, a row can be copied with target.Rows.Add(source.ItemArray). Only the
        /// TableName differs from eProduct.
        /// </summary>
        public static DataTable eProductSupplier()
        {
            try
            {

                // The TableName set here is eProductoProveedor, so ds.Tables["eProductoProveedor"]
                // is the lookup that reaches this table in the catalog set.
                return new DataTable("eProductoProveedor")
                {
                    Columns =
                    {
                        new DataColumn("Codigo", typeof(string)),
                        new DataColumn("Concepto", typeof(string)),
                        new DataColumn("Descripcion", typeof(string)),
                        new DataColumn("Precio", typeof(decimal)),
                        new DataColumn("CostoPromedio", typeof(decimal)),
                        new DataColumn("Descripcion2", typeof(string)),
                        new DataColumn("Alias", typeof(string)),
                        new DataColumn("CodigoDeBarras", typeof(string)),
                        new DataColumn("UnidadClasificacionSAT", typeof(string)),
                        new DataColumn("ClaveProdServCFDI", typeof(string)),
                        new DataColumn("ClaveUnidad", typeof(string)),
                        new DataColumn("PrecioPromedio", typeof(decimal)),
                        new DataColumn("Precio2", typeof(decimal)),
                        new DataColumn("Precio3", typeof(decimal)),
                        new DataColumn("Precio4", typeof(decimal)),
                        new DataColumn("PrecioTasaIVA", typeof(decimal)),
                        new DataColumn("Costo", typeof(decimal)),
                        new DataColumn("UltimaEntrada", typeof(DateTime)),
                        new DataColumn("Activo", typeof(bool))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable eProductoProveedor: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns the third product-shaped table, with columns identical to eProduct and a
        /// TableName of eProductoTrabajador. As with eProductSupplier, ItemArray copies line up
        /// column for column.
        /// </summary>
        public static DataTable eProductEmployee()
        {
            try
            {
                return new DataTable("eProductoTrabajador")
                {
                    Columns =
                    {
                        new DataColumn("Codigo", typeof(string)),
                        new DataColumn("Concepto", typeof(string)),
                        new DataColumn("Descripcion", typeof(string)),
                        new DataColumn("Precio", typeof(decimal)),
                        new DataColumn("CostoPromedio", typeof(decimal)),
                        new DataColumn("Descripcion2", typeof(string)),
                        new DataColumn("Alias", typeof(string)),
                        new DataColumn("CodigoDeBarras", typeof(string)),
                        new DataColumn("UnidadClasificacionSAT", typeof(string)),
                        new DataColumn("ClaveProdServCFDI", typeof(string)),
                        new DataColumn("ClaveUnidad", typeof(string)),
                        new DataColumn("PrecioPromedio", typeof(decimal)),
                        new DataColumn("Precio2", typeof(decimal)),
                        new DataColumn("Precio3", typeof(decimal)),
                        new DataColumn("Precio4", typeof(decimal)),
                        new DataColumn("PrecioTasaIVA", typeof(decimal)),
                        new DataColumn("Costo", typeof(decimal)),
                        new DataColumn("UltimaEntrada", typeof(DateTime)),
                        new DataColumn("Activo", typeof(bool))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable eProductoTrabajador: - " + ex.Message));
            }
        }
        /// <summary>
        /// Returns a two-column table with a decimal Numero and a string UUID. It has no primary
        /// key and is not added by either dataset builder, so callers create it on their own. It
        /// accepts the same UUID more than once unless the caller checks first.
        /// </summary>
        public static DataTable UUIDExistentes()
        {
            try
            {
                return new DataTable("UUIDExistentes")
                {
                    Columns =
                    {
                        new DataColumn("Numero", typeof(decimal)),
                        new DataColumn("UUID", typeof(string))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable UUIDExistentes: - " + ex.Message));
            }
        }

        /// <summary>
        /// Builds its columns with separate Columns.Add calls rather than an initializer, because
        /// the primary key can only be set once the column exists in this table.
        /// </summary>
        public static DataTable AditionalBooksMaster()
        {
            try
            {
                // The table starts with no columns. Each Add appends at the end, so AreaApp
                // becomes Columns[0], the column the key below refers to by index.
                var result = new DataTable("AditionalBooksMaster");
                result.Columns.Add(new DataColumn() { ColumnName = "AreaApp", DataType = typeof(string) });
                result.Columns.Add(new DataColumn() { ColumnName = "IdBook", DataType = typeof(string) });
                result.Columns.Add(new DataColumn() { ColumnName = "BookName", DataType = typeof(string) });
                result.Columns.Add(new DataColumn() { ColumnName = "Caption", DataType = typeof(string) });
                result.Columns.Add(new DataColumn() { ColumnName = "Visible", DataType = typeof(bool) });
                // Making AreaApp the primary key sets its Unique flag and clears AllowDBNull.
                // Adding two rows with AreaApp "A" throws ConstraintException on the second, and a
                // row with no AreaApp throws NoNullAllowedException. Rows.Find("A") can then
                // locate a row by its key.
                result.PrimaryKey = new DataColumn[] { result.Columns[0] };

                return result;
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable UUIDExistentes: - " + ex.Message));
            }
        }

        /// <summary>
        /// Builds the import-failure table with the shared column names, then Folio, Serie, UUID,
        /// CausaError and MetodoError as strings. Etapa is typed long here, while it is decimal in
        /// the other generic tables.
        /// </summary>
        public static DataTable FailImport()
        {
            try
            {
                // Columns are appended in order, so Numero becomes Columns[0], which the primary
                // key below uses. Moving another Add before it would move the key to that other
                // column.
                var result = new DataTable("FailImport");
                result.Columns.Add(new DataColumn() { ColumnName = "Numero", DataType = typeof(decimal) });
                result.Columns.Add(new DataColumn() { ColumnName = "Fase", DataType = typeof(decimal) });
                // Because Etapa is long here and decimal elsewhere, DataTable.Merge between this
                // table and one whose Etapa is decimal throws DataException over the mismatched
                // DataType.
                result.Columns.Add(new DataColumn() { ColumnName = "Etapa", DataType = typeof(long) });
                result.Columns.Add(new DataColumn() { ColumnName = "FechaRegistro", DataType = typeof(System.DateTime) });
                result.Columns.Add(new DataColumn() { ColumnName = "FechaModificacion", DataType = typeof(System.DateTime) });
                result.Columns.Add(new DataColumn() { ColumnName = "Usuario", DataType = typeof(string) });
                result.Columns.Add(new DataColumn() { ColumnName = "UsuarioModificacion", DataType = typeof(string) });
                result.Columns.Add(new DataColumn() { ColumnName = "Estatus", DataType = typeof(bool) });
                result.Columns.Add(new DataColumn() { ColumnName = "IdPeriodo", DataType = typeof(decimal) });
                result.Columns.Add(new DataColumn() { ColumnName = "IdEjercicio", DataType = typeof(decimal) });
                result.Columns.Add(new DataColumn() { ColumnName = "Importacion", DataType = typeof(int) });
                result.Columns.Add(new DataColumn() { ColumnName = "Folio", DataType = typeof(string) });
                result.Columns.Add(new DataColumn() { ColumnName = "Serie", DataType = typeof(string) });
                result.Columns.Add(new DataColumn() { ColumnName = "UUID", DataType = typeof(string) });
                result.Columns.Add(new DataColumn() { ColumnName = "CausaError", DataType = typeof(string) });
                result.Columns.Add(new DataColumn() { ColumnName = "MetodoError", DataType = typeof(string) });
                // Numero becomes the primary key, so each Numero can hold at most one failure row.
                // Recording a second failure for Numero 7 throws ConstraintException instead of
                // adding the row, and Numero cannot be left null.
                result.PrimaryKey = new DataColumn[] { result.Columns[0] };

                return result;
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable UUIDExistentes: - " + ex.Message));
            }
        }

        /// <summary>
        /// Returns a summary table of four string columns (Serie, Fecha, Folio and UUID) with no
        /// audit block and no primary key, so repeated rows are kept as given.
        /// </summary>
        public static DataTable ResumenImport()
        {
            try
            {
                // Fecha is a string here, so sorting by it compares characters: "10/01" sorts
                // before "9/01". A DateTime written into it is stored as text.
                return new DataTable("ResumenImport")
                {
                    Columns =
                    {
                        new DataColumn("Serie", typeof(string)),
                        new DataColumn("Fecha", typeof(string)),
                        new DataColumn("Folio", typeof(string)),
                        new DataColumn("UUID", typeof(string))
                    }
                };
            }
            catch (Exception ex)
            {
                throw (new Exception("No se creo DataTable UUIDExistentes: - " + ex.Message));
            }
        }

    }
}
