CREATE PROCEDURE SP_FormatoInventarioFisico(pGRP VARCHAR(255), pORDENARX VARCHAR(10))
BEGIN
  -- Formato para levantar el inventario fisico por grupo (vacio = todos): cada articulo con su
  -- existencia en sistema y una columna CONTEO vacia para anotar lo contado.
  SELECT p.Agrupacion1 AS GRUPO, p.Clave AS CLAVE, p.Descripcion AS DESCRIPCION, p.Medida AS UNIDAD,
         p.Exis_TeorU AS EXISTENCIA, CAST(NULL AS DECIMAL(18,6)) AS CONTEO
    FROM EPRODUCTENC p
   WHERE p.num_doc > 0 AND IFNULL(p.AfectaExistencia, 'S') <> 'N' AND (IFNULL(pGRP, '') = '' OR p.Agrupacion1 = pGRP)
   ORDER BY p.Agrupacion1, CASE WHEN pORDENARX = 'C' THEN p.Clave ELSE p.Descripcion END;
END
