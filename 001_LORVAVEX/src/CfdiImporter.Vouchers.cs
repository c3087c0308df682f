/*
 * Reads two kinds of complement from a CFDI record's XML text: food-voucher data with its detail
 * rows, and a fuel account statement. Both methods parse the XML on their own, match attribute
 * names case-insensitively into entity objects, copy the record's UUID in only when a total
 * attribute is present, and return null when parsing or reading fails.
 */
#pragma warning disable 1591

using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;
using System.Net.Mail;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

internal sealed partial class CfdiImporter
{
    /// <summary>
    /// Metodo que lee el complemento de vales de despensa del comprobante fiscal e incerta su UUID
    /// </summary>
    /// <param name="comprobante">Comprobante fiscal con su XML y UUID</param>
    /// <returns>Los vales de despensa con sus detalles, o null si no se pudieron leer</returns>
    public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ValesDeDespensa_Info ParseVoucher(CLS_gMaestraInfo comprobante)
    {
        string nombreAtributo;
        CLS_ValesDeDespensa_Info valesDespensa = new CLS_ValesDeDespensa_Info();
        XmlDocument xmlDoc;
        CLS_ValesDeDespensaDET_Info valesDespensaDET;
        List<CLS_ValesDeDespensaDET_Info> DetallesVI = new List<CLS_ValesDeDespensaDET_Info>();
        string xmlContent = comprobante.XML;
        xmlDoc = new XmlDocument();
        try
        {
            // Malformed or empty XML makes LoadXml throw, and the method then gives up with null
            // instead of a partial object.
            xmlDoc.LoadXml(xmlContent);
        }
        catch (Exception)
        {
            return null;
        }

        try
        {
            // Every valesDeDespensa element is read into the same object, so if several exist, a
            // later element's attributes overwrite earlier ones.
            foreach (XmlNode node in xmlDoc.GetElementsByTagName("valesDeDespensa"))
            {
                foreach (XmlAttribute atrb in node.Attributes)
                {
                    // Lowercasing the attribute name lets "Total", "TOTAL" and "total" all match
                    // the lowercase case labels.
                    nombreAtributo = atrb.Name.ToLower();
                    switch (nombreAtributo)
                    {
                        case "version": valesDespensa.version = Convert.ToDouble(atrb.Value); break;
                        case "tipooperacion": valesDespensa.tipoOperacion = atrb.Value; break;
                        case "registropatronal": valesDespensa.registroPatronal = atrb.Value; break;
                        case "numerodecuenta": valesDespensa.numeroDeCuenta = atrb.Value; break;
                        // The UUID is tied to the total attribute, so a complement without total
                        // keeps whatever UUID the new object starts with.
                        case "total": valesDespensa.total = Convert.ToDouble(atrb.Value); valesDespensa.UUID = comprobante.uuid; break;
                    }
                }
            }

            // Only the first detallesVD element is used; when none exists the indexer yields null
            // and the next call throws, which the catch turns into null.
            XmlElement detallesVD = (XmlElement)xmlDoc.GetElementsByTagName("detallesVD")[0];

            foreach (XmlNode nodeDetallesVD in detallesVD.GetElementsByTagName("detalleVD"))
            {
                // A fresh detail object per detalleVD keeps rows from sharing values; unknown
                // attributes are ignored and leave that field at its default.
                valesDespensaDET = new CLS_ValesDeDespensaDET_Info();
                foreach (XmlAttribute atrb1 in nodeDetallesVD.Attributes)
                {
                    nombreAtributo = atrb1.Name.ToLower();
                    switch (nombreAtributo)
                    {
                        case "identificador": valesDespensaDET.identificador = atrb1.Value; break;
                        case "fecha": valesDespensaDET.fecha = Convert.ToDateTime(atrb1.Value); break;
                        case "rfc": valesDespensaDET.rfc = atrb1.Value; break;
                        case "curp": valesDespensaDET.curp = atrb1.Value; break;
                        case "nombre": valesDespensaDET.nombre = atrb1.Value; break;
                        case "numseguridadsocial": valesDespensaDET.numSeguridadSocial = atrb1.Value; break;
                        case "importe": valesDespensaDET.importe = Convert.ToDouble(atrb1.Value); break;
                    }
                }
                DetallesVI.Add(valesDespensaDET);
            }

            // The list is attached only when it has rows, so an empty detallesVD leaves Detalles
            // as the object created it.
            if (DetallesVI.Count > 0)
            {
                valesDespensa.Detalles = DetallesVI;
            }
        }
        catch (Exception)
        {
            return null;
        }

        // A result is returned only when it carries at least one detail row.
        if ((valesDespensa != null) && (valesDespensa.Detalles.Count > 0))
        {
            return valesDespensa;
        }

        return null;
    }


    /// <summary>
    /// Metodo que incerta la UUID en la informacion del estado de cuenta de combustible
    /// </summary>
    /// <param name="comprobante">Comprobante fiscal con su XML y UUID</param>
    /// <returns>El estado de cuenta de combustible, o null si no se pudo leer</returns>
    public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_EstadoDeCuentaCombustibleInfo ParseFuelStatement(CLS_gMaestraInfo comprobante)
    {
        CLS_EstadoDeCuentaCombustibleInfo EstadosDeCuenta = null;
        XmlNodeList nodos;
        string nombreAtributo;

        string xmlContent = comprobante.XML;
        XmlDocument xmlDoc;

        xmlDoc = new XmlDocument();
        try
        {
            xmlDoc.LoadXml(xmlContent);
        }
        catch (Exception)
        {
            return null;
        }

        try
        {
            nodos = null;
            // The older element name estadoDeCuenta is tried only when no
            // estadoDeCuentaCombustible element is found.
            nodos = xmlDoc.GetElementsByTagName("estadoDeCuentaCombustible");
            if (nodos.Count == 0)
            {
                nodos = xmlDoc.GetElementsByTagName("estadoDeCuenta");
            }

            foreach (XmlNode node in nodos)
            {
                // Each matching element replaces the previous object, so with two statements only
                // the last one's values are returned.
                EstadosDeCuenta = new CLS_EstadoDeCuentaCombustibleInfo();
                foreach (XmlAttribute atrb in node.Attributes)
                {
                    nombreAtributo = atrb.Name.ToLower();
                    switch (nombreAtributo)
                    {
                        case "tipooperacion":
                            EstadosDeCuenta.TipoOperacion = atrb.Value;
                            break;
                        case "numerodecuenta":
                            EstadosDeCuenta.NumeroDeCuenta = atrb.Value;
                            break;
                        case "subtotal":
                            EstadosDeCuenta.SubTotal = Convert.ToDouble(atrb.Value);
                            break;
                        case "total":
                            EstadosDeCuenta.Total = Convert.ToDouble(atrb.Value);
                            // As with vouchers, the UUID is copied only alongside a total
                            // attribute.
                            EstadosDeCuenta.UUID = comprobante.uuid;
                            break;
                    }
                }
            }
        }
        catch (Exception)
        {
            return null;
        }

        // EstadosDeCuenta stays null when neither element name appears, giving null to the caller.
        if (EstadosDeCuenta == null)
        {
            return null;
        }
        else
        {
            return EstadosDeCuenta;
        }
    }
}
