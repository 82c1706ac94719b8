CREATE PROCEDURE SP_MaximosYMinimos(pCVEGRP VARCHAR(255), pORDENARX VARCHAR(10))
BEGIN
  -- Maximos y minimos: existencia de cada articulo del grupo (vacio = todos) frente a su minimo y su
  -- maximo, con la situacion (BAJO MINIMO, SOBRE MAXIMO o NORMAL) y lo que falta para el maximo.
  SELECT p.Agrupacion1 AS GRUPO, p.Clave AS CLAVE, p.Descripcion AS DESCRIPCION, p.Medida AS UNIDAD,
         IFNULL(p.Exis_TeorU, 0) AS EXISTENCIA, IFNULL(p.CantidadMinima, 0) AS MINIMO, IFNULL(p.CantidadMaxima, 0) AS MAXIMO,
         CASE WHEN IFNULL(p.Exis_TeorU, 0) < IFNULL(p.CantidadMinima, 0) THEN 'BAJO MINIMO'
              WHEN IFNULL(p.CantidadMaxima, 0) > 0 AND IFNULL(p.Exis_TeorU, 0) > p.CantidadMaxima THEN 'SOBRE MAXIMO'
              ELSE 'NORMAL' END AS SITUACION,
         GREATEST(IFNULL(p.CantidadMaxima, 0) - IFNULL(p.Exis_TeorU, 0), 0) AS `FALTANTE PARA MAXIMO`
    FROM EPRODUCTENC p
   WHERE p.num_doc > 0 AND (IFNULL(pCVEGRP, '') = '' OR p.Agrupacion1 = pCVEGRP)
   ORDER BY p.Agrupacion1, CASE WHEN pORDENARX = 'C' THEN p.Clave ELSE p.Descripcion END;
END
