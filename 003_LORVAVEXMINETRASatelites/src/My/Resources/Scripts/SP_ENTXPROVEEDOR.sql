CREATE PROCEDURE sp_EntXProveedor(pFHAINI DATETIME, pFHAFIN DATETIME, pCVEPROV VARCHAR(255))
BEGIN
  -- Entradas por proveedor entre pFHAINI y pFHAFIN: cada partida de las entradas del proveedor
  -- pCVEPROV (su RFC; vacio = todos los proveedores).
  SELECT h.ClaveProveedor AS RFC, IFNULL(s.RazonSocial, h.NombreProveedor) AS PROVEEDOR, h.FechaDocumento AS FECHA,
         t.Nombre AS TIPO, h.Documento AS DOCUMENTO, h.Factura AS FACTURA, d.Codigo AS CLAVE, d.Descripcion AS DESCRIPCION,
         d.Cantidad AS CANTIDAD, d.PrecioUnitario AS PRECIO, d.SubTotal AS IMPORTE
    FROM INV_DocumentoGeneralENC h
    INNER JOIN INV_DocumentoGeneralDET d ON d.CVE_ENC = h.CVE_ENC
    INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.EntradaSalida = 'E'
    LEFT JOIN ESUPPLIERENC s ON s.num_doc > 0 AND s.RFC = h.ClaveProveedor
   WHERE h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C' AND IFNULL(h.ClaveProveedor, '') <> ''
     AND (IFNULL(pCVEPROV, '') = '' OR h.ClaveProveedor = pCVEPROV)
     AND h.FechaDocumento >= DATE(pFHAINI) AND h.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY)
   ORDER BY h.ClaveProveedor, h.FechaDocumento, h.Documento, d.idDet;
END
