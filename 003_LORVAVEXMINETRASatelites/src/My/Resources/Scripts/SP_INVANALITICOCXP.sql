CREATE PROCEDURE sp_InvAnaliticoCXP(pFTRO3 DATETIME, pFTRO4 DATETIME)
BEGIN
  -- Analitico de cuentas por pagar: las entradas con proveedor (ClaveProveedor = RFC) entre pFTRO3 y
  -- pFTRO4, una fila por documento, con factura, importe, dias de credito del proveedor y vencimiento.
  SELECT h.ClaveProveedor AS RFC, IFNULL(s.RazonSocial, h.NombreProveedor) AS PROVEEDOR, h.FechaDocumento AS FECHA,
         t.Nombre AS TIPO, h.Documento AS DOCUMENTO, h.Factura AS FACTURA, h.OrdendeCompra AS `ORDEN DE COMPRA`,
         h.TotalSubTotal AS SUBTOTAL, h.TotalImpuestos AS IMPUESTOS, h.GranTotal AS TOTAL,
         IFNULL(s.DiasCredito, 0) AS `DIAS CREDITO`, DATE_ADD(DATE(h.FechaDocumento), INTERVAL IFNULL(s.DiasCredito, 0) DAY) AS VENCIMIENTO
    FROM INV_DocumentoGeneralENC h
    INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.EntradaSalida = 'E'
    LEFT JOIN ESUPPLIERENC s ON s.num_doc > 0 AND s.RFC = h.ClaveProveedor
   WHERE h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C' AND IFNULL(h.ClaveProveedor, '') <> ''
     AND h.FechaDocumento >= DATE(pFTRO3) AND h.FechaDocumento < DATE_ADD(DATE(pFTRO4), INTERVAL 1 DAY)
   ORDER BY h.ClaveProveedor, h.FechaDocumento, h.Documento;
END
