CREATE PROCEDURE SP_GeneraPolizaAjuste(pFHAINI DATETIME, pFHAFIN DATETIME, pSINMOV VARCHAR(10), pUSUARIO VARCHAR(255))
BEGIN
  -- Poliza de ajustes de inventario entre pFHAINI y pFHAFIN: los documentos de ajuste de entrada (ID_EA)
  -- cargan la cuenta de inventario del articulo y abonan la cuenta de balance (CDBalance de
  -- INV_Config_GeneralENC); los de ajuste de salida (ID_SA) al reves. pSINMOV = 'S' agrega en cero las
  -- cuentas de inventario sin ajustes. pUSUARIO queda como quien la elaboro.
  SELECT r.Fecha AS FECHA, r.Tipo AS TIPO, r.Documento AS DOCUMENTO, r.Cuenta AS CUENTA, r.Descripcion AS DESCRIPCION,
         r.Cargo AS CARGO, r.Abono AS ABONO, pUSUARIO AS USUARIO
    FROM (SELECT m.FechaDocumento AS Fecha, m.TipoNombre AS Tipo, m.Documento, m.NumDoc, 1 AS Orden,
                 IFNULL(p.CveCtaContable, '') AS Cuenta, 'INVENTARIO' AS Descripcion,
                 SUM(CASE WHEN m.Entradas > 0 THEN m.Importe ELSE 0 END) AS Cargo,
                 SUM(CASE WHEN m.Salidas > 0 THEN m.Importe ELSE 0 END) AS Abono
            FROM (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') m
            INNER JOIN EPRODUCTENC p ON p.num_doc > 0 AND p.Clave = m.Codigo
            INNER JOIN INV_Config_GeneralENC c ON c.num_doc = 1 AND m.TipodeDocumento IN (c.ID_EA, c.ID_SA)
           WHERE m.FechaDocumento >= DATE(pFHAINI) AND m.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY)
           GROUP BY m.FechaDocumento, m.TipoNombre, m.Documento, m.NumDoc, p.CveCtaContable
          UNION ALL
          SELECT m.FechaDocumento, m.TipoNombre, m.Documento, m.NumDoc, 2, IFNULL(MAX(c.CDBalance), ''), 'AJUSTE DE INVENTARIO',
                 SUM(CASE WHEN m.Salidas > 0 THEN m.Importe ELSE 0 END), SUM(CASE WHEN m.Entradas > 0 THEN m.Importe ELSE 0 END)
            FROM (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') m
            INNER JOIN INV_Config_GeneralENC c ON c.num_doc = 1 AND m.TipodeDocumento IN (c.ID_EA, c.ID_SA)
           WHERE m.FechaDocumento >= DATE(pFHAINI) AND m.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY)
           GROUP BY m.FechaDocumento, m.TipoNombre, m.Documento, m.NumDoc
          UNION ALL
          SELECT NULL, NULL, NULL, NULL, 3, a.Cuenta, 'INVENTARIO SIN AJUSTES', 0, 0
            FROM (SELECT DISTINCT IFNULL(p.CveCtaContable, '') AS Cuenta FROM EPRODUCTENC p WHERE p.num_doc > 0) a
           WHERE IFNULL(pSINMOV, 'N') = 'S'
             AND NOT EXISTS (SELECT 1 FROM (SELECT d.Codigo, h.num_doc AS NumDoc, h.Documento, h.FechaDocumento, h.TipodeDocumento, t.Nombre AS TipoNombre,
                 h.ClaveProveedor, h.NombreProveedor, h.ClaveDepartamen, h.NombreDepartame, h.Almacen, h.Factura,
                 CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END AS Entradas,
                 CASE WHEN t.EntradaSalida = 'E' THEN 0 ELSE IFNULL(d.Cantidad, 0) END AS Salidas,
                 IFNULL(d.PrecioUnitario, 0) AS Precio,
                 IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) AS Importe
            FROM INV_DocumentoGeneralDET d
            INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
            INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S') x INNER JOIN EPRODUCTENC px ON px.num_doc > 0 AND px.Clave = x.Codigo
                              INNER JOIN INV_Config_GeneralENC cx ON cx.num_doc = 1 AND x.TipodeDocumento IN (cx.ID_EA, cx.ID_SA)
                              WHERE IFNULL(px.CveCtaContable, '') = a.Cuenta
                                AND x.FechaDocumento >= DATE(pFHAINI) AND x.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY))) r
   ORDER BY r.Orden = 3, r.Fecha, r.NumDoc, r.Orden, r.Cuenta;
END
