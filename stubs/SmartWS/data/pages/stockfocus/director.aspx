<html>
<head><title>Stock Focus: Director {symbol}</title></head>
<body>
<h1>Director: {symbol}</h1>
<p>The company's board of directors.</p>
<table>
{director}</table>
</body>
</html>
