CREATE PROCEDURE SP_COM_OCXFECHA(pFTRO1 DATETIME, pFTRO2 DATETIME)
BEGIN
  -- Ordenes de compra (tipos ID_OC, ID_OCS, ID_OCF, ID_OCD) con fecha de pFTRO1 a pFTRO2, una fila
  -- por partida con lo que falta por surtir.
  SELECT h.num_doc, h.OrdendeCompra, h.FechaDocumento, h.ClaveProveedor, h.NombreProveedor, h.Estatus,
         d.Codigo, IFNULL(NULLIF(d.Descripcion, ''), p.Descripcion) AS Descripcion, d.Cantidad,
         CASE WHEN h.Estatus = 'N' AND IFNULL(d.CantFaltante, 0) = 0 THEN d.Cantidad ELSE d.CantFaltante END AS CantFaltante,
         d.PrecioUnitario, d.SubTotal, d.ValorIVA, d.ValorIEPS, h.GranTotal
    FROM COM_DocumentoGeneralENC h
    INNER JOIN COM_Config_GeneralENC c ON c.num_doc = 1 AND h.TipodeDocumento IN (c.ID_OC, c.ID_OCS, c.ID_OCF, c.ID_OCD)
    LEFT JOIN COM_DocumentoGeneralDET d ON d.CVE_ENC = h.CVE_ENC
    LEFT JOIN EPRODUCTENC p ON p.num_doc > 0 AND p.Clave = d.Codigo
   WHERE h.num_doc > 0
     AND h.FechaDocumento >= DATE(pFTRO1) AND h.FechaDocumento < DATE_ADD(DATE(pFTRO2), INTERVAL 1 DAY)
   ORDER BY h.FechaDocumento, h.num_doc, d.idDet;
END
