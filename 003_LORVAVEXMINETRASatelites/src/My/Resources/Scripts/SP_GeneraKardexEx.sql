CREATE PROCEDURE SP_GeneraKardexEx(pFHAINI DATETIME, pFHAFIN DATETIME, pCVEINI VARCHAR(255), pCVEFIN VARCHAR(255), pSINEXIST VARCHAR(10))
BEGIN
  -- Existencias por articulo (claves de pCVEINI a pCVEFIN; vacias = todas): existencia inicial al
  -- pFHAINI, entradas y salidas del periodo, existencia final, costo promedio e importe.
  -- pSINEXIST = 'S' incluye los articulos con existencia final en cero.
  SELECT e.Clave AS CLAVE, e.Descripcion AS DESCRIPCION, e.Unidad AS UNIDAD, e.Inicial AS `EXISTENCIA INICIAL`,
         e.Entradas AS ENTRADAS, e.Salidas AS SALIDAS, e.Inicial + e.Entradas - e.Salidas AS `EXISTENCIA FINAL`,
         e.Costo AS `COSTO PROMEDIO`, (e.Inicial + e.Entradas - e.Salidas) * e.Costo AS IMPORTE
    FROM (SELECT p.Clave, p.Descripcion, p.Medida AS Unidad,
                 IFNULL(SUM(CASE WHEN m.FechaDocumento < DATE(pFHAINI) THEN m.Entradas - m.Salidas ELSE 0 END), 0) AS Inicial,
                 IFNULL(SUM(CASE WHEN m.FechaDocumento >= DATE(pFHAINI) THEN m.Entradas ELSE 0 END), 0) AS Entradas,
                 IFNULL(SUM(CASE WHEN m.FechaDocumento >= DATE(pFHAINI) THEN m.Salidas ELSE 0 END), 0) AS Salidas,
                 CASE WHEN IFNULL(SUM(m.Entradas), 0) > 0 THEN SUM(CASE WHEN m.Entradas > 0 THEN m.Importe ELSE 0 END) / SUM(m.Entradas)
                      ELSE IFNULL(p.Ult_Prec, 0) END AS Costo
            FROM EPRODUCTENC p
            LEFT JOIN (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') m ON m.Codigo = p.Clave AND m.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY)
           WHERE p.num_doc > 0
             AND (IFNULL(pCVEINI, '') = '' OR p.Clave >= pCVEINI) AND (IFNULL(pCVEFIN, '') = '' OR p.Clave <= pCVEFIN)
           GROUP BY p.Clave, p.Descripcion, p.Medida, p.Ult_Prec) e
   WHERE IFNULL(pSINEXIST, 'N') = 'S' OR e.Inicial + e.Entradas - e.Salidas <> 0
   ORDER BY e.Clave;
END
