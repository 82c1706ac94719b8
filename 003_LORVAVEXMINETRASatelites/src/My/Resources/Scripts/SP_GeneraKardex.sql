CREATE PROCEDURE SP_GeneraKardex(pFHAINI DATETIME, pFHAFIN DATETIME, pCVEINI VARCHAR(255), pCVEFIN VARCHAR(255), pSINMOV VARCHAR(10))
BEGIN
  -- Kardex de almacen: por articulo (claves de pCVEINI a pCVEFIN; vacias = todas) la existencia
  -- inicial al pFHAINI, cada movimiento del periodo con su existencia acumulada, ordenado por fecha.
  -- pSINMOV = 'S' incluye tambien los articulos sin movimientos en el periodo (solo su saldo inicial).
  SELECT k.Clave AS CLAVE, k.Descripcion AS DESCRIPCION, k.Unidad AS UNIDAD, k.Fecha AS FECHA, k.Tipo AS TIPO,
         k.Documento AS DOCUMENTO, k.Entradas AS ENTRADAS, k.Salidas AS SALIDAS, k.Precio AS PRECIO,
         SUM(k.Entradas - k.Salidas) OVER (PARTITION BY k.Clave ORDER BY k.Orden, k.Fecha, k.Renglon) AS EXISTENCIA
    FROM (SELECT p.Clave, p.Descripcion, p.Medida AS Unidad, DATE(pFHAINI) AS Fecha, 'SALDO INICIAL' AS Tipo, NULL AS Documento,
                 IFNULL(SUM(m.Entradas - m.Salidas), 0) AS Entradas, 0 AS Salidas, NULL AS Precio, 0 AS Orden, 0 AS Renglon
            FROM EPRODUCTENC p
            LEFT JOIN (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') m ON m.Codigo = p.Clave AND m.FechaDocumento < DATE(pFHAINI)
           WHERE p.num_doc > 0
             AND (IFNULL(pCVEINI, '') = '' OR p.Clave >= pCVEINI) AND (IFNULL(pCVEFIN, '') = '' OR p.Clave <= pCVEFIN)
           GROUP BY p.Clave, p.Descripcion, p.Medida
          UNION ALL
          SELECT p.Clave, p.Descripcion, p.Medida, m.FechaDocumento, m.TipoNombre, m.Documento, m.Entradas, m.Salidas, m.Precio, 1, m.NumDoc
            FROM EPRODUCTENC p
            INNER JOIN (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') m ON m.Codigo = p.Clave
           WHERE p.num_doc > 0
             AND m.FechaDocumento >= DATE(pFHAINI) AND m.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY)
             AND (IFNULL(pCVEINI, '') = '' OR p.Clave >= pCVEINI) AND (IFNULL(pCVEFIN, '') = '' OR p.Clave <= pCVEFIN)) k
   WHERE IFNULL(pSINMOV, 'N') = 'S'
      OR EXISTS (SELECT 1 FROM (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') x WHERE x.Codigo = k.Clave
                  AND x.FechaDocumento >= DATE(pFHAINI) AND x.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY))
   ORDER BY k.Clave, k.Orden, k.Fecha, k.Renglon;
END
