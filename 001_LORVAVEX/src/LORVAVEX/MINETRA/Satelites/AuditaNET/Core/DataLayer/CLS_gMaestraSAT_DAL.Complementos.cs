/*
 * Builds Oracle PL/SQL script text that stores a CFDI's comercio exterior, addenda order-number,
 * vales de despensa and fuel account data in tables whose names the caller passes in; nothing here
 * runs SQL, each public method only returns a string. Each builder writes a BEGIN…END block into a
 * StringBuilder. Text values are quoted after EscapeSqlLiteral doubles their single quotes, and
 * numbers pass through FormatSqlNumber so they use a '.' decimal point. USR is stamped with the
 * initials of the global current user. Bind variables such as :frmdetail_fld_book_id are only
 * named in the text, so whoever executes the script must bind them. On an exception the first two
 * builders return a single "--Error en" comment line, while the last two return whatever text was
 * built before the failure.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
  public partial class CLS_gMaestraSAT_DAL: CLS_gMaestraDAL
  {
    /// <summary>
    /// Builds one nested block per header entry: an INSERT into ComercioExteriorTableName, then an
    /// inner FOR block holding one INSERT per mercancia and one per descripción específica of that
    /// mercancia. An empty list returns an empty string. Any exception, including a null list, an
    /// empty Mercancias list or a null nested entity, replaces the whole result with one error
    /// comment line.
    /// </summary>
    public string BuildComplementoComercioExterior(List<EntityObjects.Complementos.ComercioExterior.CLS_ComercioExteriorSATInfo> ComplementoComercioExteriorList, string ComercioExteriorTableName, string ComercioExtMercanciaTableName, string MercanciaDescEspecificaTableName)
    {
      // Accumulates the finished script for every header processed so far.
      StringBuilder vSQLInsertStatment = new StringBuilder();
      // Holds only the current header's mercancias block. It is merged into the main builder and
      // cleared at the end of each iteration.
      StringBuilder vSQLInsertStatmentMercancias = new StringBuilder();
      try
      {
        #region COMERCIOOUTSAT TABLE (INSERT)
        if (ComplementoComercioExteriorList.Count > 0)
        {
          #region FIELDS OF CLS_ComercioExteriorSAT_Info
          // These objects only supply column names through their properties. They are created once
          // per call and reused for every row.
          EntityObjects.Complementos.ComercioExterior.CLS_ComercioExteriorSATFieldNames vComercioExteriorFN = new EntityObjects.Complementos.ComercioExterior.CLS_ComercioExteriorSATFieldNames();
          EntityObjects.Complementos.ComercioExterior.CLS_MercanciaSATFieldNames vMercanciaFN = new EntityObjects.Complementos.ComercioExterior.CLS_MercanciaSATFieldNames();
          EntityObjects.Complementos.ComercioExterior.CLS_DescripcionEspecificaSATFieldNames vDescripcionEspecificaFN = new EntityObjects.Complementos.ComercioExterior.CLS_DescripcionEspecificaSATFieldNames();
          EntityObjects.Complementos.ComercioExterior.CLS_PropietarioSATFieldNames vPropietarioFN = new EntityObjects.Complementos.ComercioExterior.CLS_PropietarioSATFieldNames();
          EntityObjects.Complementos.ComercioExterior.CLS_EmisorSATFieldNames vEmisorFN = new EntityObjects.Complementos.ComercioExterior.CLS_EmisorSATFieldNames();
          EntityObjects.Complementos.ComercioExterior.CLS_DomicilioEmisorSATFieldNames vEmisorDomicilioFN = new EntityObjects.Complementos.ComercioExterior.CLS_DomicilioEmisorSATFieldNames();
          EntityObjects.Complementos.ComercioExterior.CLS_ReceptorSATFieldNames vReceptorFN = new EntityObjects.Complementos.ComercioExterior.CLS_ReceptorSATFieldNames();
          EntityObjects.Complementos.ComercioExterior.CLS_DomicilioReceptorSATFieldNames vReceptorDomicilioFN = new EntityObjects.Complementos.ComercioExterior.CLS_DomicilioReceptorSATFieldNames();
          EntityObjects.Complementos.ComercioExterior.CLS_DestinatarioSATFieldNames vDestinatarioFN = new EntityObjects.Complementos.ComercioExterior.CLS_DestinatarioSATFieldNames();
          EntityObjects.Complementos.ComercioExterior.CLS_DomicilioDestinatarioSATFieldNames vDestinatarioDomicilioFN = new EntityObjects.Complementos.ComercioExterior.CLS_DomicilioDestinatarioSATFieldNames();
          #endregion
          #region POST TO COMERCIOOUT SAT TABLE & MERCANCIAS
          // Each iteration produces a self-contained block: BEGIN, the header insert, the nested
          // mercancias block, then the closing ENDs appended at the end of the loop body.
          foreach (EntityObjects.Complementos.ComercioExterior.CLS_ComercioExteriorSATInfo vComercioExteriorRowSATInfo in ComplementoComercioExteriorList)
          {
            #region COMERCIOOUTSAT TABLE (Insert Row Statment)
            vSQLInsertStatment.AppendLine(
          @"/**COMERCIOOUTSAT**/");
            vSQLInsertStatment.AppendLine(
            @"BEGIN");
            // These three lines are SQL comments that list the OperacionId columns shared by the
            // three tables. They have no effect when the script runs.
            vSQLInsertStatment.AppendLine(
            String.Format(@"/*{0}.{1}, {2}.{1}, {3}.{1}*/", MercanciaDescEspecificaTableName, vDescripcionEspecificaFN.OperacionId, ComercioExtMercanciaTableName, ComercioExteriorTableName));
            vSQLInsertStatment.AppendLine(
            String.Format(@"/*{0}.{1}, {2}.{1}*/", ComercioExtMercanciaTableName, vMercanciaFN.OperacionId, ComercioExteriorTableName));
            vSQLInsertStatment.AppendLine(
            String.Format(@"/*{0}.{1}*/", ComercioExteriorTableName, vComercioExteriorFN.OperacionId));
            vSQLInsertStatment.AppendLine(
            String.Format(@"/*{0}*/", "INSERT FOR COMERCIOOUTSAT"));
            // The column list and the SELECT below are matched by position. There are 53 columns
            // filled from the inner SELECT plus 4 filled by the outer SELECT, 57 in total. Adding
            // or reordering a column here needs the same change in the value lines below.
            vSQLInsertStatment.AppendLine(
            String.Format(@"INSERT INTO {0} (", ComercioExteriorTableName));
            vSQLInsertStatment.AppendLine(
            String.Format(@"{0}, {1}, {2}, {3}, {4}, {5},",
                          vComercioExteriorFN.Version, vComercioExteriorFN.MotivoTraslado, vComercioExteriorFN.TipoOperacion,
                          vComercioExteriorFN.ClaveDePedimento, vComercioExteriorFN.CertificadoOrigen, vComercioExteriorFN.NumCertificadoOrigen));
            vSQLInsertStatment.AppendLine(
            String.Format(@"{0}, {1}, {2}, {3}, {4}, {5},",
                          vComercioExteriorFN.NumeroExportadorConfiable, vComercioExteriorFN.Incoterm, vComercioExteriorFN.Subdivision,
                          vComercioExteriorFN.Observaciones, vComercioExteriorFN.TipoCambioUSD, vComercioExteriorFN.TotalUSD));
            vSQLInsertStatment.AppendLine(
                        String.Format(@"{0}, {1},", vPropietarioFN.PropietarioNumRegIdTrib, vPropietarioFN.ResidenciaFiscal));
            vSQLInsertStatment.AppendLine(
                        String.Format(@"{0}, {1}, {2}, {3},", vDestinatarioFN.NumRegIdTrib, vDestinatarioFN.Rfc, vDestinatarioFN.Curp, vDestinatarioFN.Nombre));
            vSQLInsertStatment.AppendLine(
                        String.Format(@"{0}, {1}, {2}, {3}, {4},", vDestinatarioDomicilioFN.Calle, vDestinatarioDomicilioFN.NumeroExterior, vDestinatarioDomicilioFN.NumeroInterior, vDestinatarioDomicilioFN.Colonia, vDestinatarioDomicilioFN.Localidad));
            vSQLInsertStatment.AppendLine(
                        String.Format(@"{0}, {1}, {2}, {3}, {4},", vDestinatarioDomicilioFN.Referencia, vDestinatarioDomicilioFN.Municipio, vDestinatarioDomicilioFN.Estado, vDestinatarioDomicilioFN.Pais, vDestinatarioDomicilioFN.CodigoPostal));
            vSQLInsertStatment.AppendLine(
                        String.Format(@"{0},", vEmisorFN.Curp));
            vSQLInsertStatment.AppendLine(
                        String.Format(@"{0}, {1}, {2}, {3}, {4},", vEmisorDomicilioFN.Calle, vEmisorDomicilioFN.NumeroExterior, vEmisorDomicilioFN.NumeroInterior, vEmisorDomicilioFN.Colonia, vEmisorDomicilioFN.Localidad));
            vSQLInsertStatment.AppendLine(
                        String.Format(@"{0}, {1}, {2}, {3}, {4},", vEmisorDomicilioFN.Referencia, vEmisorDomicilioFN.Municipio, vEmisorDomicilioFN.Estado, vEmisorDomicilioFN.Pais, vEmisorDomicilioFN.CodigoPostal));
            vSQLInsertStatment.AppendLine(
                        String.Format(@"{0},", vReceptorFN.NumRegIdTrib));
            vSQLInsertStatment.AppendLine(
                        String.Format(@"{0}, {1}, {2}, {3}, {4},", vReceptorDomicilioFN.Calle, vReceptorDomicilioFN.NumeroExterior, vReceptorDomicilioFN.NumeroInterior, vReceptorDomicilioFN.Colonia, vReceptorDomicilioFN.Localidad));
            vSQLInsertStatment.AppendLine(
                        String.Format(@"{0}, {1}, {2}, {3}, {4},", vReceptorDomicilioFN.Referencia, vReceptorDomicilioFN.Municipio, vReceptorDomicilioFN.Estado, vReceptorDomicilioFN.Pais, vReceptorDomicilioFN.CodigoPostal));
            // The last four columns come from the outer SELECT in this order: OperacionId gets
            // :frmdetail_fld_book_id, OperacionBookId gets NULL, OperacionGenericId gets
            // :frmdetail_fld_cmxDesc_GenericID, and USR gets the user initials.
            vSQLInsertStatment.AppendLine(
                        String.Format(@"PAIS, ZONA, ZONA2, {0}, {1}, {2}, USR)", vComercioExteriorFN.OperacionId, vComercioExteriorFN.OperacionBookId, vComercioExteriorFN.OperacionGenericId));
            // X.* expands to the inner single-row SELECT's 53 values in order, and the four
            // trailing values are appended after them.
            vSQLInsertStatment.AppendLine(
                        String.Format(@"SELECT X.*, :frmdetail_fld_book_id, NULL, :frmdetail_fld_cmxDesc_GenericID, '{0}' FROM (SELECT ", EscapeSqlLiteral(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales)));
            // Text goes inside quotes. String.Format renders a null from EscapeSqlLiteral as
            // nothing, so a null text field becomes ''. CertificadoOrigen and Subdivision are
            // nullable and fall back to an unquoted 0.
            vSQLInsertStatment.Append(
                        String.Format(@"{0}, '{1}', '{2}', '{3}', {4}, '{5}', ",
                          FormatSqlNumber(vComercioExteriorRowSATInfo.Version), EscapeSqlLiteral(vComercioExteriorRowSATInfo.MotivoTraslado), EscapeSqlLiteral(vComercioExteriorRowSATInfo.TipoOperacion),
                          EscapeSqlLiteral(vComercioExteriorRowSATInfo.ClaveDePedimento), vComercioExteriorRowSATInfo.CertificadoOrigen ?? 0, EscapeSqlLiteral(vComercioExteriorRowSATInfo.NumCertificadoOrigen)));
            vSQLInsertStatment.Append(
                        String.Format(@"'{0}', '{1}', {2}, '{3}', {4}, {5}, ",
                          EscapeSqlLiteral(vComercioExteriorRowSATInfo.NumeroExportadorConfiable), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Incoterm), vComercioExteriorRowSATInfo.Subdivision ?? 0,
                          EscapeSqlLiteral(vComercioExteriorRowSATInfo.Observaciones), FormatSqlNumber(vComercioExteriorRowSATInfo.TipoCambioUSD), FormatSqlNumber(vComercioExteriorRowSATInfo.TotalUSD)));
            // Propietario, Destinatario, Emisor, Receptor and their Domicilio objects are read
            // without null checks. A null one throws, and the catch block then replaces the whole
            // script with the error line.
            vSQLInsertStatment.Append(
                        String.Format(@"'{0}', '{1}', ",
                          EscapeSqlLiteral(vComercioExteriorRowSATInfo.Propietario.NumRegIdTrib), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Propietario.ResidenciaFiscal)));
            vSQLInsertStatment.Append(
                        String.Format(@"'{0}', '{1}', '{2}', '{3}', ",
                          EscapeSqlLiteral(vComercioExteriorRowSATInfo.Destinatario.NumRegIdTrib), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Destinatario.Rfc), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Destinatario.Curp), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Destinatario.Nombre)));
            vSQLInsertStatment.Append(
                        String.Format(@"'{0}', '{1}', '{2}', '{3}', '{4}', ",
                          EscapeSqlLiteral(vComercioExteriorRowSATInfo.Destinatario.Domicilio.Calle), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Destinatario.Domicilio.NumeroExterior), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Destinatario.Domicilio.NumeroInterior), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Destinatario.Domicilio.Colonia), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Destinatario.Domicilio.Localidad)));
            vSQLInsertStatment.Append(
                        String.Format(@"'{0}', '{1}', '{2}', '{3}', '{4}', ",
                          EscapeSqlLiteral(vComercioExteriorRowSATInfo.Destinatario.Domicilio.Referencia), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Destinatario.Domicilio.Municipio), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Destinatario.Domicilio.Estado), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Destinatario.Domicilio.Pais), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Destinatario.Domicilio.CodigoPostal)));
            vSQLInsertStatment.Append(
                        String.Format(@"'{0}', ",
                          EscapeSqlLiteral(vComercioExteriorRowSATInfo.Emisor.Curp)));
            vSQLInsertStatment.Append(
                        String.Format(@"'{0}', '{1}', '{2}', '{3}', '{4}', ",
                          EscapeSqlLiteral(vComercioExteriorRowSATInfo.Emisor.Domicilio.Calle), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Emisor.Domicilio.NumeroExterior), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Emisor.Domicilio.NumeroInterior), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Emisor.Domicilio.Colonia), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Emisor.Domicilio.Localidad)));
            vSQLInsertStatment.Append(
                        String.Format(@"'{0}', '{1}', '{2}', '{3}', '{4}', ",
                          EscapeSqlLiteral(vComercioExteriorRowSATInfo.Emisor.Domicilio.Referencia), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Emisor.Domicilio.Municipio), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Emisor.Domicilio.Estado), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Emisor.Domicilio.Pais), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Emisor.Domicilio.CodigoPostal)));
            vSQLInsertStatment.Append(
                        String.Format(@"'{0}', ",
                          EscapeSqlLiteral(vComercioExteriorRowSATInfo.Receptor.NumRegIdTrib)));
            vSQLInsertStatment.Append(
                        String.Format(@"'{0}', '{1}', '{2}', '{3}', '{4}', ",
                          EscapeSqlLiteral(vComercioExteriorRowSATInfo.Receptor.Domicilio.Calle), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Receptor.Domicilio.NumeroExterior), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Receptor.Domicilio.NumeroInterior), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Receptor.Domicilio.Colonia), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Receptor.Domicilio.Localidad)));
            vSQLInsertStatment.Append(
                        String.Format(@"'{0}', '{1}', '{2}', '{3}', '{4}', ",
                          EscapeSqlLiteral(vComercioExteriorRowSATInfo.Receptor.Domicilio.Referencia), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Receptor.Domicilio.Municipio), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Receptor.Domicilio.Estado), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Receptor.Domicilio.Pais), EscapeSqlLiteral(vComercioExteriorRowSATInfo.Receptor.Domicilio.CodigoPostal)));
            // PAIS, ZONA and ZONA2 receive the same literal and two zeros for every row, not
            // values taken from the entity.
            vSQLInsertStatment.Append(String.Format(@"'{0}', {1}, {2}", "CHINA", 0, 0));
            // Closes the single-row inner SELECT on DUAL that X refers to.
            vSQLInsertStatment.AppendLine(@" FROM DUAL) X;");
            #endregion
            #region COMERCIOOUTMERCANCIAS TABLE (INSERT)
            // For Loop process of detail atribute for mercancia of the current row
            if (vComercioExteriorRowSATInfo.Mercancias.Count > 0)
            {

              vSQLInsertStatmentMercancias.AppendLine(
                      @"/**MERCANCIAS**/");
              vSQLInsertStatmentMercancias.AppendLine(
                      @"BEGIN");
              // The FOR loop reads at most one NIVELES row (ROWNUM = 1), and the goods inserts are
              // written inside its body. They therefore run once when a matching row exists and
              // not at all when none does. The loop variable item is not used by the generated
              // inserts.
              vSQLInsertStatmentMercancias.AppendLine(
                      @"  FOR item IN (SELECT  DESCRIPCION FROM   NIVELES");
              vSQLInsertStatmentMercancias.AppendLine(
                      @"                        WHERE   TIPO LIKE 'UNIDADMEDIDACOMERCIOEXT' AND ROWNUM = 1) LOOP");
              #region MERCANCIAS TABLE (INSERT ROW)
              // Each mercancia yields one INSERT followed by the inserts for its descriptions. All
              // of them share the same OperacionId bind variable.
              foreach (EntityObjects.Complementos.ComercioExterior.CLS_MercanciaSATInfo vMercanciaRowSATInfo in vComercioExteriorRowSATInfo.Mercancias)
              {

                vSQLInsertStatmentMercancias.AppendLine(
                        String.Format(@"    /*{0}*/", "INSERT FOR MERCANCIAS"));
                vSQLInsertStatmentMercancias.AppendLine(
                        String.Format(@"INSERT INTO {0} (", ComercioExtMercanciaTableName));
                vSQLInsertStatmentMercancias.AppendLine(
                        String.Format(@"{0}, {1}, {2}, ", vMercanciaFN.NoIdentificacion, vMercanciaFN.FraccionArancelaria, vMercanciaFN.UnidadAduana));
                // Append rather than AppendLine keeps the column list open so the next line can
                // add ", USR)". The result is eight columns: seven from the inner SELECT plus the
                // initials.
                vSQLInsertStatmentMercancias.Append(
                        String.Format(@"{0}, {1}, {2}, {3}", vMercanciaFN.CantidadAduana, vMercanciaFN.ValorUnitarioAduana, vMercanciaFN.ValorDolares, vMercanciaFN.OperacionId));
                vSQLInsertStatmentMercancias.AppendLine(
                        String.Format(@", USR) SELECT X.*, '{0}' FROM (SELECT ", EscapeSqlLiteral(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales)));
                vSQLInsertStatmentMercancias.Append(
                        String.Format(@"'{0}', '{1}', '{2}', ", EscapeSqlLiteral(vMercanciaRowSATInfo.NoIdentificacion), EscapeSqlLiteral(vMercanciaRowSATInfo.FraccionArancelaria), EscapeSqlLiteral(vMercanciaRowSATInfo.UnidadAduana)));
                // OperacionId receives the same :frmdetail_fld_book_id bind used for the header's
                // OperacionId. The header and its goods rows therefore carry the same value when
                // the script runs.
                vSQLInsertStatmentMercancias.Append(
                        String.Format(@"{0}, {1}, {2}, {3}", FormatSqlNumber(vMercanciaRowSATInfo.CantidadAduana), FormatSqlNumber(vMercanciaRowSATInfo.ValorUnitarioAduana), FormatSqlNumber(vMercanciaRowSATInfo.ValorDolares), ":frmdetail_fld_book_id"));
                vSQLInsertStatmentMercancias.AppendLine(
                        @" FROM DUAL) X;");
                // A mercancia with no descriptions simply gets no description inserts. An empty
                // goods list, by contrast, is rejected further down.
                if (vMercanciaRowSATInfo.DescripcionesEspecificas.Count > 0)
                {
                  vSQLInsertStatmentMercancias.AppendLine(
                          String.Format(@"    /*{0}*/", "INSERT FOR DESCRIPCIONES ESPECIFICAS"));
                  foreach (EntityObjects.Complementos.ComercioExterior.CLS_DescipcionEspecificaSATInfo vDescripcionEspecificaRowSATInfo in vMercanciaRowSATInfo.DescripcionesEspecificas)
                  {
                    // This table uses INSERT … VALUES with USR as the first column. The values
                    // written on the next lines must follow the order USR, Marca, Modelo,
                    // SubModelo, NumeroSerie, OperacionId.
                    vSQLInsertStatmentMercancias.Append(
                            String.Format(@"INSERT INTO {0} (", MercanciaDescEspecificaTableName));
                    vSQLInsertStatmentMercancias.AppendLine(
                            String.Format(@"USR, {0}, {1}, {2}, {3}, {4})", vDescripcionEspecificaFN.Marca, vDescripcionEspecificaFN.Modelo, vDescripcionEspecificaFN.SubModelo, vDescripcionEspecificaFN.NumeroSerie, vDescripcionEspecificaFN.OperacionId));
                    vSQLInsertStatmentMercancias.Append(
                            String.Format(@"VALUES ('{0}', ", EscapeSqlLiteral(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales)));
                    vSQLInsertStatmentMercancias.AppendLine(
                            String.Format(@"'{0}', '{1}', '{2}', '{3}', {4})", EscapeSqlLiteral(vDescripcionEspecificaRowSATInfo.Marca), EscapeSqlLiteral(vDescripcionEspecificaRowSATInfo.Modelo), EscapeSqlLiteral(vDescripcionEspecificaRowSATInfo.SubModelo), EscapeSqlLiteral(vDescripcionEspecificaRowSATInfo.NumeroSerie), ":frmdetail_fld_book_id"));
                    // The terminator for the description INSERT is written on its own line.
                    vSQLInsertStatmentMercancias.AppendLine(
                            @"    ;");
                  }
                }
              }
              #endregion
            }
            else
            {
              // Aborts the whole list, not just this header. The catch block discards the text
              // built for earlier headers as well and returns only this message as a comment.
              throw new Exception("El complemento de comercio exterior no contiene mercancias");
            }
            #endregion
            // "END LOOP;" closes the FOR, the first "END;" closes the mercancias BEGIN, and the
            // second "END;" closes the header's BEGIN. The goods block is therefore nested inside
            // the header block.
            vSQLInsertStatment.AppendLine(String.Format(@"{0}  END LOOP;" + "\r\n" + @"END;" + "\r\n" + @"END;", vSQLInsertStatmentMercancias.ToString()));
            // Without this reset, the next header's block would repeat the goods of every previous
            // header.
            vSQLInsertStatmentMercancias.Clear();
          }
          #endregion
        }
        #endregion
      }
      catch (Exception vException)
      {
        // Clearing first means the caller gets only the error line, never a half-built script.
        vSQLInsertStatment.Clear();
        // Line breaks are replaced with spaces so the whole message stays inside one "--" comment.
        // A raw newline would end the comment and leave the rest of the message as SQL text.
        vSQLInsertStatment.AppendLine(@"--Error en BuildComplementoComercioExterior: " + vException.Message.Replace("\r", " ").Replace("\n", " "));
      }
      return vSQLInsertStatment.ToString();
    }

    /// <summary>
    /// Produces a block that first deletes and then reinserts the row for this UUID and order
    /// number. Running it twice therefore leaves one row, not two. A null record makes the catch
    /// block return an error comment instead.
    /// </summary>
    public string BuildAddendanumOrden(CLS_AddendaNumOrden_Info AddendanumOrden, string TableAddendanumOrden)
    {
      StringBuilder vScript = new StringBuilder();
      try
      {
        vScript.AppendLine(@"/******************INSERT INTO ADDENDAORDENCOMPRA******************************/");
        vScript.AppendLine(@"BEGIN");
        // For example, UUID A1 with order 7 produces "WHERE UUID =  'A1' AND NUMORDEN = '7'". A
        // quote inside either value is doubled so it stays inside the literal.
        vScript.AppendLine(@"DELETE FROM " + TableAddendanumOrden + @" WHERE UUID =  '" + EscapeSqlLiteral(AddendanumOrden.UUID) + @"' AND NUMORDEN = '" + EscapeSqlLiteral(AddendanumOrden.numOrden) + @"';");
        vScript.AppendLine(@"/******************INSERT INTO ADDENDAORDENCOMPRA******************/");
        vScript.AppendLine(@"INSERT INTO " + TableAddendanumOrden + @"(USR, NUMORDEN, UUID, DATE_CREATED, TIME_CREATED, HOST_ID)");
        // DATE_CREATED, TIME_CREATED and HOST_ID are filled from bind variables that the executing
        // code must supply.
        vScript.AppendLine(@"VALUES ('" + EscapeSqlLiteral(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales) + @"', '" + EscapeSqlLiteral(AddendanumOrden.numOrden) + @"', '" + EscapeSqlLiteral(AddendanumOrden.UUID) + @"', :frmdetail_fld_date, :frmdetail_fld_time, :frmdetail_fld_host_id);");
        vScript.AppendLine(@"END;");
      }
      catch (Exception vException)
      {
        vScript.Clear();
        // The message is chosen in order: a null record first, then a blank table name. The
        // exception's own text is used only when the record is present and the table name is not
        // blank.
        vScript.AppendLine(@"--Error en BuilAddendanumOrden: " + (AddendanumOrden == null ? "EL PARAMETRO AddendanumOrden no puede ser nulo" :
                                                                                        (!String.IsNullOrWhiteSpace(TableAddendanumOrden)? " El error obtenido =" + vException.Message : "EL PARAMETRO TableAddendanumOrden no puede ser nulo")));
      }
      return vScript.ToString();
    }

    /// <summary>
    /// Writes a delete and insert for the header row keyed by UUID, then refills the detail table
    /// from Detalles. An exception is swallowed, and the method returns the text appended before
    /// the failure.
    /// </summary>
    public string BuildComplementoValesDeDespensa(CLS_ValesDeDespensa_Info ValesDeDespensa, string TableValesDeDespensa, string TableValesDeDespensaDET)
    {
      StringBuilder vScript = new StringBuilder();
      try
      {
        vScript.AppendLine(@"/********************************FUNCION PARA INSERTAR VALESDESPENSA********************************/");
        vScript.AppendLine(@"/*FUNCTION GuardarValesDespensaSAT RETURN number IS*/");
        vScript.AppendLine(@"BEGIN");
        vScript.AppendLine(@"--SELECT * FROM " + TableValesDeDespensa + @" WHERE UUID = '" + EscapeSqlLiteral(ValesDeDespensa.UUID) + @"';");
        // Deleting by UUID before the insert makes rerunning the script replace this record's
        // header row instead of duplicating it.
        vScript.AppendLine(@"DELETE FROM " + TableValesDeDespensa + @" WHERE UUID =  '" + EscapeSqlLiteral(ValesDeDespensa.UUID) + @"';");
        vScript.AppendLine(@"--INSERT INTO COMERCIOINCOMPLEMENTOVALESDESPENSA");
        vScript.AppendLine(@"INSERT INTO " + TableValesDeDespensa + @"");
        // version and total are unquoted invariant-culture numbers. The other values are quoted
        // text.
        vScript.AppendLine(String.Format(@"(USR,VERSION,TIPOOPERACION,REGISTROPATRONAL,NUMEROCUENTA,TOTAL,UUID)
                                        VALUES 
                                        ('{0}', {1}, '{2}', '{3}', '{4}', {5}, '{6}');", EscapeSqlLiteral(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales), FormatSqlNumber(ValesDeDespensa.version), EscapeSqlLiteral(ValesDeDespensa.tipoOperacion), EscapeSqlLiteral(ValesDeDespensa.registroPatronal),
                                                                                           EscapeSqlLiteral(ValesDeDespensa.numeroDeCuenta), FormatSqlNumber(ValesDeDespensa.total), EscapeSqlLiteral(ValesDeDespensa.UUID)));
        // This DELETE has no WHERE clause, so every row of the detail table is removed before this
        // record's details are inserted. The detail inserts carry no UUID column.
        vScript.AppendLine(@"DELETE FROM " + TableValesDeDespensaDET + @";");
        foreach (CLS_ValesDeDespensaDET_Info vInfo in ValesDeDespensa.Detalles)
        {
        vScript.AppendLine(@"INSERT INTO " + TableValesDeDespensaDET + @"");
        // The date is written as day/month/four-digit year to match the TO_DATE mask 'DD/MM/YYYY';
        // both sides must change together. importe is inserted as quoted text, not through
        // FormatSqlNumber.
        vScript.AppendLine(String.Format(@"(USR,IDENTIFICADOR, FECHA, RFC, CURP, NOMBRE, NUMSEGURIDADSOCIAL, IMPORTE)
                                                                                        VALUES ('{0}', '{1}', TO_DATE('{2}', 'DD/MM/YYYY'), '{3}', '{4}', '{5}', '{6}', '{7}');", EscapeSqlLiteral(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales), EscapeSqlLiteral(vInfo.identificador), Convert.ToDateTime(vInfo.fecha).ToString("dd/MM/yyyy"),
                                                                                                                                                                                        EscapeSqlLiteral(vInfo.rfc), EscapeSqlLiteral(vInfo.curp), EscapeSqlLiteral(vInfo.nombre), EscapeSqlLiteral(vInfo.numSeguridadSocial), EscapeSqlLiteral(vInfo.importe)));
        }
        vScript.AppendLine(@"END;");
      }
      catch (Exception vException)
      {
      }
      // If an exception occurred, this may be a partial script, for example one ending before
      // END;, and it carries no error marker.
      return vScript.ToString();
    }

    /// <summary>
    /// Writes a delete-then-insert block for one fuel account statement keyed by UUID. Exceptions
    /// are swallowed as in the vales builder, so a failure yields the partial text.
    /// </summary>
    public string BuildEstadoDeCuentaCombustible(CLS_EstadoDeCuentaCombustibleInfo EstadoDeCuentaCombustible, string TableEstadoDeCuentaCombustible)
    {
      StringBuilder vScript = new StringBuilder();
      try
      {
        vScript.AppendLine(@"/********************************FUNCION PARA INSERTAR Estado de cuenta de Combustible********************************/");
        vScript.AppendLine(@"/*FUNCTION GuardarEstadoDeCuentaCombustible RETURN number IS*/");
        vScript.AppendLine(@"BEGIN");
        vScript.AppendLine(@"--SELECT * FROM " + TableEstadoDeCuentaCombustible + @" WHERE UUID = '" + EscapeSqlLiteral(EstadoDeCuentaCombustible.UUID) + @"';");
        vScript.AppendLine(@"DELETE FROM " + TableEstadoDeCuentaCombustible + @" WHERE UUID = '" + EscapeSqlLiteral(EstadoDeCuentaCombustible.UUID) + @"';");
        vScript.AppendLine(@"--INSERT INTO COMERCIOINCOMPLEMENTOEStadoDeCuentaCombustible");
        vScript.AppendLine(@"INSERT INTO " + TableEstadoDeCuentaCombustible + @"");
        // All six values are quoted, including SubTotal and Total. These go through
        // EscapeSqlLiteral, which uses plain ToString, so their text follows the current culture
        // rather than the invariant one.
        vScript.AppendLine(String.Format(@"(USR,TIPOOPERACION,NUMEROCUENTA,SUBTOTAL,TOTAL,UUID)
                                           VALUES 
                                           ('{0}', '{1}', '{2}', '{3}', '{4}', '{5}');", EscapeSqlLiteral(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales), EscapeSqlLiteral(EstadoDeCuentaCombustible.TipoOperacion), EscapeSqlLiteral(EstadoDeCuentaCombustible.NumeroDeCuenta),
                                                                                           EscapeSqlLiteral(EstadoDeCuentaCombustible.SubTotal), EscapeSqlLiteral(EstadoDeCuentaCombustible.Total), EscapeSqlLiteral(EstadoDeCuentaCombustible.UUID)));
        vScript.AppendLine(@"END;");
      }
      catch (Exception vException)
      {
      }
      return vScript.ToString();
    }

    /// <summary>
    /// Prepares a value for use inside a single-quoted SQL literal, for example a'b becomes a''b.
    /// The surrounding quotes are added by the caller's format string.
    /// </summary>
    private static string EscapeSqlLiteral(object Value)
    {
      // A null input yields null, which String.Format then renders as empty text.
      return Value == null ? null : Value.ToString().Replace("'", "''");
    }

    /// <summary>
    /// Turns a number, or numeric text, into an invariant-culture literal. This prevents a culture
    /// that uses a comma decimal separator from splitting one value into two SQL values.
    /// </summary>
    private static string FormatSqlNumber(object Value)
    {
      if (Value == null) return null;
      IFormattable vFormattable = Value as IFormattable;
      // IFormattable values such as double or decimal are formatted with the invariant culture.
      // Anything else falls back to ToString.
      string vText = vFormattable != null ? vFormattable.ToString(null, CultureInfo.InvariantCulture) : Value.ToString();
      // Parsing through decimal turns exponent forms into plain digits: double 1E-05 gives
      // "1E-05", which becomes 0.00001. Text such as "12.50" keeps its scale. Thousands separators
      // and NaN throw FormatException, and values beyond decimal's range such as 1E+30 throw
      // OverflowException; the caller's catch block handles both.
      return Decimal.Parse(vText.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture);
    }
  }
}
