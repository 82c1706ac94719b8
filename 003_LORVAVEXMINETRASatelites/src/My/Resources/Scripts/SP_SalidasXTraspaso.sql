CREATE PROCEDURE SP_SalidasXTraspaso(pFHAINI DATETIME, pFHAFIN DATETIME, pALM VARCHAR(255), pGRP VARCHAR(255), pORDENARX VARCHAR(10), pSINMOV VARCHAR(10))
BEGIN
  -- Salidas por traspaso: lo que salio en documentos del tipo de salida por traspaso (ID_ST de
  -- INV_Config_GeneralENC) entre pFHAINI y pFHAFIN, por almacen destino (ProyectoID de INV_AlmacenesENC) y articulo. pALM y pGRP
  -- filtran (vacio = todos); pSINMOV = 'S' agrega los articulos del grupo sin traspasos.
  SELECT r.Almacen AS ALMACEN, r.NombreAlmacen AS `NOMBRE ALMACEN`, r.Grupo AS GRUPO, r.Clave AS CLAVE,
         r.Descripcion AS DESCRIPCION, r.Cantidad AS CANTIDAD, r.Costo AS COSTO
    FROM (SELECT m.Almacen, MAX(a.Descripcion) AS NombreAlmacen, p.Agrupacion1 AS Grupo, p.Clave, p.Descripcion,
                 SUM(m.Salidas) AS Cantidad, SUM(m.Importe) AS Costo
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
            LEFT JOIN INV_AlmacenesENC a ON a.num_doc > 0 AND a.ProyectoID = m.Almacen
           WHERE p.num_doc > 0
             AND m.TipodeDocumento = (SELECT c.ID_ST FROM INV_Config_GeneralENC c WHERE c.num_doc = 1 LIMIT 1)
             AND m.FechaDocumento >= DATE(pFHAINI) AND m.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY)
             AND (IFNULL(pALM, '') = '' OR m.Almacen = pALM) AND (IFNULL(pGRP, '') = '' OR p.Agrupacion1 = pGRP)
           GROUP BY m.Almacen, p.Agrupacion1, p.Clave, p.Descripcion
          UNION ALL
          SELECT '', '', p.Agrupacion1, p.Clave, p.Descripcion, 0, 0
            FROM EPRODUCTENC p
           WHERE IFNULL(pSINMOV, 'N') = 'S' AND p.num_doc > 0 AND (IFNULL(pGRP, '') = '' OR p.Agrupacion1 = pGRP)
             AND NOT EXISTS (SELECT 1 FROM (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') x WHERE x.Codigo = p.Clave
                              AND x.TipodeDocumento = (SELECT c.ID_ST FROM INV_Config_GeneralENC c WHERE c.num_doc = 1 LIMIT 1)
                              AND (IFNULL(pALM, '') = '' OR x.Almacen = pALM)
                              AND x.FechaDocumento >= DATE(pFHAINI) AND x.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY))) r
   ORDER BY r.Almacen, r.Grupo, CASE WHEN pORDENARX = 'C' THEN r.Clave ELSE r.Descripcion END;
END
