<html>
<head><title>{type} Rates</title></head>
<body>
<h1>Bank Rate: {type} Rates (% a year)</h1>
<table>
{rates}</table>
</body>
</html>
