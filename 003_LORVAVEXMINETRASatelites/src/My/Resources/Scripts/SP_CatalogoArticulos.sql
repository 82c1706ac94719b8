CREATE PROCEDURE SP_CatalogoArticulos()
BEGIN
  -- Catalogo de articulos: todos los articulos vivos con su grupo, unidad, precio y existencia.
  SELECT p.Clave AS CLAVE, p.Descripcion AS DESCRIPCION, p.DescripcionLarga AS `DESCRIPCION LARGA`,
         p.Agrupacion1 AS GRUPO, p.Agrupacion2 AS SUBGRUPO, p.Medida AS UNIDAD, p.ValorUnitario AS PRECIO,
         p.Exis_TeorU AS EXISTENCIA, p.CantidadMinima AS MINIMO, p.CantidadMaxima AS MAXIMO, p.CveCtaContable AS `CUENTA CONTABLE`
    FROM EPRODUCTENC p
   WHERE p.num_doc > 0
   ORDER BY p.Clave;
END
