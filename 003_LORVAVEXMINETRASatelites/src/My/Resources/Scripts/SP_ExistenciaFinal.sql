CREATE PROCEDURE SP_ExistenciaFinal(pFHA DATETIME, pGRP VARCHAR(255), pSHOWENCERO VARCHAR(10), pSHOWGRUPOS VARCHAR(10), pORDENARX VARCHAR(10))
BEGIN
  -- Existencia final de cada articulo a la fecha de corte pFHA (movimientos hasta ese dia), con su
  -- costo promedio e importe. pGRP filtra el grupo (vacio = todos); pSHOWENCERO = 'S' muestra tambien
  -- los articulos sin existencia; pSHOWGRUPOS = 'S' los agrupa por sub-grupo (Agrupacion2).
  SELECT e.Grupo AS GRUPO, CASE WHEN pSHOWGRUPOS = 'S' THEN e.SubGrupo ELSE '' END AS SUBGRUPO,
         e.Clave AS CLAVE, e.Descripcion AS DESCRIPCION, e.Unidad AS UNIDAD, e.Existencia AS EXISTENCIA,
         e.Costo AS `COSTO PROMEDIO`, e.Existencia * e.Costo AS IMPORTE
    FROM (SELECT IFNULL(p.Agrupacion1, '') AS Grupo, IFNULL(p.Agrupacion2, '') AS SubGrupo, p.Clave, p.Descripcion, p.Medida AS Unidad,
                 IFNULL(SUM(m.Entradas - m.Salidas), 0) AS Existencia,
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
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') m ON m.Codigo = p.Clave AND m.FechaDocumento < DATE_ADD(DATE(pFHA), INTERVAL 1 DAY)
           WHERE p.num_doc > 0 AND (IFNULL(pGRP, '') = '' OR p.Agrupacion1 = pGRP)
           GROUP BY p.Agrupacion1, p.Agrupacion2, p.Clave, p.Descripcion, p.Medida, p.Ult_Prec) e
   WHERE IFNULL(pSHOWENCERO, 'N') = 'S' OR e.Existencia <> 0
   ORDER BY e.Grupo, CASE WHEN pSHOWGRUPOS = 'S' THEN e.SubGrupo ELSE '' END,
            CASE WHEN pORDENARX = 'C' THEN e.Clave ELSE e.Descripcion END;
END
