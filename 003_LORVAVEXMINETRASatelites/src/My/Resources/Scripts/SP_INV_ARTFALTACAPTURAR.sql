CREATE PROCEDURE sp_inv_artfaltacapturar(pFTRO1 VARCHAR(255))
BEGIN
  -- Articulos que faltan capturar en el inventario fisico de folio pFTRO1: los que afectan existencia
  -- y no tienen unidades contadas en ese documento (no estan en el o su conteo sigue en cero).
  SELECT p.Agrupacion1 AS GRUPO, p.Clave AS CLAVE, p.Descripcion AS DESCRIPCION, p.Medida AS UNIDAD,
         IFNULL(p.Exis_TeorU, 0) AS EXISTENCIA
    FROM EPRODUCTENC p
   WHERE p.num_doc > 0 AND IFNULL(p.AfectaExistencia, 'S') <> 'N'
     AND NOT EXISTS (SELECT 1 FROM INV_InventarioFisicoDET d
                      INNER JOIN INV_InventarioFisicoENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0
                      WHERE h.num_doc = pFTRO1 AND d.Articulo = p.Clave AND IFNULL(d.Unidades, 0) <> 0)
   ORDER BY p.Clave;
END
