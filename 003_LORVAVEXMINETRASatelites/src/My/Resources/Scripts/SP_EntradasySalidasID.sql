CREATE PROCEDURE SP_EntradasySalidasID(pNUM_DOC DECIMAL(18,6))
BEGIN
  -- Documento general de inventario: el documento num_doc = pNUM_DOC con sus partidas.
  SELECT t.Nombre AS TIPO, h.Documento AS DOCUMENTO, h.num_doc AS FOLIO, h.FechaDocumento AS FECHA, h.Estatus AS ESTATUS,
         h.ClaveProveedor AS `CLAVE PROVEEDOR`, h.NombreProveedor AS PROVEEDOR, h.ClaveDepartamen AS `CLAVE DEPARTAMENTO`,
         h.NombreDepartame AS DEPARTAMENTO, h.Factura AS FACTURA, h.OrdendeCompra AS `ORDEN DE COMPRA`,
         h.Observaciones1 AS OBSERVACIONES1, h.Observaciones2 AS OBSERVACIONES2,
         d.Codigo AS CLAVE, d.Descripcion AS DESCRIPCION, d.Cantidad AS CANTIDAD, d.PrecioUnitario AS PRECIO,
         d.PorcIVA AS `PORC IVA`, d.ValorIVA AS IVA, d.SubTotal AS IMPORTE,
         h.TotalSubTotal AS SUBTOTAL, h.TotalImpuestos AS IMPUESTOS, h.GranTotal AS TOTAL
    FROM INV_DocumentoGeneralENC h
    LEFT JOIN INV_DocumentoGeneralDET d ON d.CVE_ENC = h.CVE_ENC
    LEFT JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0
   WHERE h.num_doc = pNUM_DOC AND h.num_doc > 0
   ORDER BY d.idDet;
END
